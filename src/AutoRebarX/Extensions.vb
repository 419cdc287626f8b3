Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

' In zalranex, which holds both zalranex.AutoRebar and zalranex.AutoRebarX, so that every file
' sees these whatever it imports.
Namespace Global.zalranex

    ''' <summary>
    ''' Utility's point and UCS functions, called as members of the AutoCAD types.
    ''' </summary>
    Public Module UtilityExtensions

        ''' <summary>
        ''' Utility.To2d: the point without its Z.
        ''' </summary>
        <Extension>
        Public Function To2d(point As Point3d) As Point2d
            Return Utility.To2d(point)
        End Function

        ''' <summary>
        ''' Utility.ToGlobal: a point given in doc's current UCS, in world coordinates.
        ''' </summary>
        <Extension>
        Public Function ToGlobal(point As Point3d, doc As Document) As Point3d
            Return Utility.ToGlobal(point, doc)
        End Function

        ''' <summary>
        ''' Utility.UcsAngle: the angle of doc's UCS X axis from the world X axis.
        ''' </summary>
        <Extension>
        Public Function UcsAngle(doc As Document) As Double
            Return Utility.UcsAngle(doc)
        End Function

    End Module

End Namespace
