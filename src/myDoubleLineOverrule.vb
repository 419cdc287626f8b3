Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.GraphicsSystem
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Public Class myDoubleLineOverrule
    Inherits DrawableOverrule
    Public Overrides Function WorldDraw(ByVal drawable As Drawable, ByVal wd As WorldDraw) As Boolean
        ' DirectCast throws if the overruled object is not a Line, so this overrule only suits
        ' Line entities.
        Dim myLine As Line = DirectCast(drawable, Line)
        Dim vNormalized As Vector3d
        Dim myTextStyle As TextStyle

        ' A unit vector perpendicular to the line, so each copy is drawn exactly 5 units away on
        ' either side.
        vNormalized = myLine.Delta.GetPerpendicularVector().GetNormal()
        wd.Geometry.WorldLine(myLine.StartPoint + vNormalized * 5, myLine.EndPoint + vNormalized * 5)
        wd.Geometry.WorldLine(myLine.StartPoint - vNormalized * 5, myLine.EndPoint - vNormalized * 5)

        myTextStyle = New TextStyle
        ' ".00" gives two decimals without a leading zero, e.g. 12.5 → "12.50" and 0.25 → ".25".
        wd.Geometry.Text(myLine.StartPoint + 0.5 * myLine.Delta, myLine.Normal, myLine.Delta, Format(myLine.Length, ".00"), True, myTextStyle)
        myTextStyle.Dispose()

        ' The base WorldDraw is never called, so only the two offset lines and the label appear,
        ' not the line itself.
        Return True
    End Function
End Class
