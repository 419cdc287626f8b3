' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.GraphicsInterface): drawing recorded as readable lines.
Imports System.Globalization
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.GraphicsInterface

    Public MustInherit Class Drawable
        Inherits RXObject

        ''' <summary>Draws through the first applicable DrawableOverrule when overruling is on, else the object's own drawing.</summary>
        Public Function WorldDraw(wd As WorldDraw) As Boolean
            Dim ov = Overrule.First(Of DrawableOverrule)(Me)
            If ov IsNot Nothing Then Return ov.WorldDraw(Me, wd)
            Return SubWorldDraw(wd)
        End Function

        ''' <summary>The object's own drawing.</summary>
        Protected Friend Overridable Function SubWorldDraw(wd As WorldDraw) As Boolean
            Return True
        End Function
    End Class

    Public MustInherit Class DrawableOverrule
        Inherits Overrule

        ''' <summary>Goes on to the next applicable drawable overrule, or draws the object itself.</summary>
        Public Overridable Function WorldDraw(drawable As Drawable, wd As WorldDraw) As Boolean
            Dim nxt = Overrule.Next(Of DrawableOverrule)(Me, drawable)
            If nxt IsNot Nothing Then Return nxt.WorldDraw(drawable, wd)
            Return drawable.SubWorldDraw(wd)
        End Function
    End Class

    ''' <summary>A drawing context; what is drawn is recorded in Geometry.Drawn.</summary>
    Public Class WorldDraw
        Inherits RXObject
        Private ReadOnly mGeometry As New WorldGeometry()

        Public Sub New()
        End Sub
        Public ReadOnly Property Geometry As WorldGeometry
            Get
                Return mGeometry
            End Get
        End Property
    End Class

    Public Enum ArcType
        ArcSimple = 0
    End Enum

    ''' <summary>Records one readable line per primitive in Drawn (numbers G6, invariant culture).</summary>
    Public Class WorldGeometry
        Inherits RXObject

        ''' <summary>What was drawn, one line per primitive, e.g. "line (0,5,0) (100,5,0)".</summary>
        Public ReadOnly Drawn As New List(Of String)

        Public Sub New()
        End Sub

        Friend Shared Function Num(value As Double) As String
            If Math.Abs(value) < 0.000000001 Then value = 0
            Return value.ToString("G6", CultureInfo.InvariantCulture)
        End Function
        Friend Shared Function Pt(p As Point3d) As String
            Return "(" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z) & ")"
        End Function

        ''' <summary>
        ''' Only a text line is recorded and False returned, here as in each primitive below, while
        ''' AutoCAD renders the geometry.
        ''' </summary>
        Public Function WorldLine(startPoint As Point3d, endPoint As Point3d) As Boolean
            Drawn.Add("line " & Pt(startPoint) & " " & Pt(endPoint))
            Return False
        End Function
        Public Function Polyline(points As Point3dCollection, normal As Vector3d, subEntityMarker As IntPtr) As Boolean
            Drawn.Add("polyline " & String.Join(" ", points.Select(Function(p) Pt(p))))
            Return False
        End Function
        ''' <summary>
        ''' The normal is dropped, so a circle in any plane is recorded alike.
        ''' </summary>
        Public Function Circle(center As Point3d, radius As Double, normal As Vector3d) As Boolean
            Drawn.Add("circle " & Pt(center) & " r " & Num(radius))
            Return False
        End Function
        ''' <summary>Recorded as "arc (centre) r R (start) (end)".</summary>
        Public Function CircularArc(center As Point3d, radius As Double, normal As Vector3d, startVector As Vector3d, sweepAngle As Double, arcType As ArcType) As Boolean
            Dim s = startVector.GetNormal() * radius
            Drawn.Add("arc " & Pt(center) & " r " & Num(radius) & " " & Pt(center + s) & " " & Pt(center + s.RotateBy(sweepAngle, normal)))
            Return False
        End Function
        ''' <summary>
        ''' Height, width, obliquing and direction are ignored; only the message and position are
        ''' recorded.
        ''' </summary>
        Public Function Text(position As Point3d, normal As Vector3d, direction As Vector3d, height As Double, width As Double, oblique As Double, message As String) As Boolean
            Drawn.Add("text """ & message & """ at " & Pt(position))
            Return False
        End Function
        Public Function Text(position As Point3d, normal As Vector3d, direction As Vector3d, message As String, raw As Boolean, textStyle As TextStyle) As Boolean
            Drawn.Add("text """ & message & """ at " & Pt(position))
            Return False
        End Function
        Friend Sub Point(position As Point3d)
            Drawn.Add("point " & Pt(position))
        End Sub
    End Class

    Public Class TextStyle
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Structure FontDescriptor
        ''' <summary>
        ''' Only the typeface is kept; AutoCAD's FontDescriptor also carries the bold, italic,
        ''' character-set and pitch values.
        ''' </summary>
        Public Sub New(fontTypeface As String, bold As Boolean, italic As Boolean, characterSet As Integer, pitchAndFamily As Integer)
            Me.TypeFace = fontTypeface
        End Sub
        Public ReadOnly Property TypeFace As String
    End Structure

End Namespace
