' Carries two points as an Input for a curved section. They are stored in the order given, exposed
' read-only as Point1 and Point2, and not checked for distinctness or alignment.
Imports Autodesk.AutoCAD.Geometry
Public Class TwoNodesCurvedSectionInput
    Inherits Input

    Private mPoint1 As Point3d
    Public ReadOnly Property Point1 As Point3d
        Get
            Return mPoint1
        End Get
    End Property

    Private mPoint2 As Point3d
    Public ReadOnly Property Point2 As Point3d
        Get
            Return mPoint2
        End Get
    End Property

    Public Sub New(ByVal Point1 As Point3d, ByVal Point2 As Point3d)
        mPoint1 = Point1
        mPoint2 = Point2
    End Sub
End Class
