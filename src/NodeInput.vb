' Wraps one Point3d as an Input; the point is set at construction and only read afterwards through
' Point.
Imports Autodesk.AutoCAD.Geometry
Public Class NodeInput
    Inherits Input

    Private mPoint As Point3d
    Public ReadOnly Property Point As Point3d
        Get
            Return mPoint
        End Get
    End Property

    Public Sub New(ByVal PointIn As Point3d)
        mPoint = PointIn
    End Sub
End Class
