' Carries one point as an Input for a curved section; it is set at construction and exposed
' read-only.
Imports Autodesk.AutoCAD.Geometry
Public Class SingleNodeCurvedSectionInput
    Inherits Input

    Private mPoint As Point3d
    Public ReadOnly Property Point As Point3d
        Get
            Return mPoint
        End Get
    End Property

    Public Sub New(Point As Point3d)
        mPoint = Point
    End Sub
End Class
