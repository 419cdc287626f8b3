' A straight bar piece kept as one LineSegment3d; its end points and length come from the segment,
' and its tangent is the same at both ends.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Public Class StraightSection
    Inherits Section

    Private mSegmento3d As LineSegment3d
    Public Overrides ReadOnly Property PointInitial As Point3d
        Get
            Return mSegmento3d.StartPoint
        End Get
    End Property
    Public Overrides ReadOnly Property PointFinal As Point3d
        Get
            Return mSegmento3d.EndPoint
        End Get
    End Property
    Public Overrides ReadOnly Property TangenteInitial As Vector3d
        Get
            If Lunghezza > 0 Then
                ' Not normalised: the vector's length equals Lunghezza, so a segment from (0,0,0)
                ' to (3,4,0) returns (3,4,0), whereas CurvedSection returns unit tangents.
                Return PointInitial.GetVectorTo(PointFinal)
            Else
                ' A zero-length segment has no direction, so the X axis is returned instead.
                Return Vector3d.XAxis
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property TangenteFinal As Vector3d
        Get
            Return TangenteInitial
        End Get
    End Property

    Public Overrides ReadOnly Property Lunghezza As Double
        Get
            Return mSegmento3d.Length
        End Get
    End Property

    Public ReadOnly Property Segmento3d As LineSegment3d
        Get
            Return mSegmento3d
        End Get
    End Property

    Public Sub New(segmento3d As LineSegment3d)
        mSegmento3d = segmento3d
    End Sub
    Public Sub New(Point1 As Point3d, Point2 As Point3d)
        mSegmento3d = New LineSegment3d(Point1, Point2)
    End Sub
    ''' <summary>
    ''' The vector is the offset from Point1 to the end point, not a unit direction.
    ''' </summary>
    Public Sub New(Point1 As Point3d, vettore As Vector3d)
        mSegmento3d = New LineSegment3d(Point1, vettore)
    End Sub
    Public Sub New(Point1 As Point3d, tangente1 As Vector3d, lunghezza As Double)
        ' Scaling to unit length makes the segment exactly lunghezza long whatever the tangent's
        ' size: tangent (3,4,0) with length 10 ends at Point1 + (6,8,0).
        Dim u_tangente1 As Vector3d = tangente1.DivideBy(tangente1.Length)
        mSegmento3d = New LineSegment3d(Point1, u_tangente1.MultiplyBy(lunghezza))
    End Sub

End Class
