' Draws a mark number inside a slot outline sized to fit it, with the text centred. The main
' constructor builds the text and outline at the origin, rotates both about the origin, then moves
' them to the given centre. Move and Rotate transform the same two objects that DBObjects holds,
' and DrawMe adds them only when the symbol is valid.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class MarkSymbol
   Private ReadOnly mDBText As DBText
   Private ReadOnly mCircleSymbol As Polyline
   Dim mDBObjects As DBObjectCollection
   Public Sub New(ByVal mCircleSymbol As Polyline)
      Me.mCircleSymbol = mCircleSymbol
   End Sub

   Public ReadOnly Property DBObjects As DBObjectCollection
      Get
         If mDBObjects = Nothing Then
            mDBObjects = New DBObjectCollection
         End If
         Return mDBObjects
      End Get
   End Property
   Private ReadOnly mWidth As Double
   Public ReadOnly Property SymbolWidth As Double
      Get
         Return mWidth
      End Get
   End Property
   Public ReadOnly Property SymbolHeigh As Double
   Private ReadOnly mIsvalid As Boolean
   Public ReadOnly Property IsValid() As Boolean
      Get
         Return mIsvalid
      End Get
   End Property
   Friend Sub New(ByVal db As Database, ByVal text As String, ByVal textHeight_ud As Double, ByVal center As Point3d, ByVal rotation_rad As Double)
      ' Empty text leaves the symbol invalid with no objects built.
      If text = "" Then
         mIsvalid = False
         Exit Sub
      End If
      Me.mDBText = New DBText With {.Position = Point3d.Origin,
          .TextString = text,
          .TextStyleId = Styles.TextStyle.Id(db),
          .Height = textHeight_ud}
      Dim ext As Extents3d = mDBText.GeometricExtents
      Dim textLength As Double = ext.MaxPoint.X - ext.MinPoint.X
      Me.mDBText.Position = Point3d.Origin - (0.5 * textLength) * Vector3d.XAxis - 0.5 * textHeight_ud * Vector3d.YAxis
      Dim D As Double = Options.Current.LocalDimension.UnitarOffset * Me.mDBText.Height
      Dim d2 As Double = 1.25 * D
      Dim heigth As Double = (textHeight_ud + 2 * D)
      ' The height adds offset D above and below the text. The width adds the larger margin d2 on
      ' each side but never falls below the height, so a short number gets a circle.
      Dim width As Double = Math.Max(heigth, (ext.MaxPoint.X - ext.MinPoint.X) + 2 * d2)
      Me.SymbolHeigh = heigth
      Me.mWidth = width
      ' w is the length of the straight top and bottom edges. The two end arcs take the rest of
      ' the width, so w = 0 makes P1 and P2 coincide.
      Dim w As Double = width - heigth
      Dim P1 As Point2d = Point2d.Origin - (0.5 * w) * Vector2d.XAxis + (0.5 * heigth) * Vector2d.YAxis
      Dim P2 As Point2d = Point2d.Origin + (0.5 * w) * Vector2d.XAxis + (0.5 * heigth) * Vector2d.YAxis
      Dim P3 As Point2d = P2 - (heigth * Vector2d.YAxis)
      Dim P4 As Point2d = P1 - (heigth * Vector2d.YAxis)
      Me.mCircleSymbol = New Polyline
      Me.mCircleSymbol.AddVertexAt(0, P1, 0, 0, 0)
      ' A bulge of -1 turns the following segment into a clockwise semicircle. That is how P2 to
      ' P3 and P4 to P1 become the rounded ends.
      Me.mCircleSymbol.AddVertexAt(1, P2, -1, 0, 0)
      Me.mCircleSymbol.AddVertexAt(2, P3, 0, 0, 0)
      Me.mCircleSymbol.AddVertexAt(3, P4, -1, 0, 0)
      Me.mCircleSymbol.Closed = True
      ' Rotating about the origin before displacing turns the symbol about its own centre.
      ' Swapping the two steps would swing it around the world origin instead.
      Dim m As Matrix3d = Matrix3d.Rotation(rotation_rad, Vector3d.ZAxis, Point3d.Origin)
      mDBText.TransformBy(m)
      mCircleSymbol.TransformBy(m)
      Dim m2 As Matrix3d = Matrix3d.Displacement((Point3d.Origin).GetVectorTo(center))
      mDBText.TransformBy(m2)
      mCircleSymbol.TransformBy(m2)
      Me.mDBObjects = New DBObjectCollection From {mDBText, mCircleSymbol}
      mIsvalid = True
   End Sub
   Public Sub DrawMe(ByVal db As Database, ByVal BlockTableRecordName As String)
      If Not Me.IsValid Then Exit Sub
      Utility.AddToBTR(db, DBObjects, BlockTableRecordName)
   End Sub
   Public Sub Move(ByVal displacement As Vector3d)
      Dim m As Matrix3d = Matrix3d.Displacement(displacement)
      mDBText.TransformBy(m)
      mCircleSymbol.TransformBy(m)
   End Sub
   Public Sub Rotate(ByVal angle_rad As Double, ByVal center As Point3d)
      Dim m As Matrix3d = Matrix3d.Rotation(angle_rad, Vector3d.ZAxis, center)
      mDBText.TransformBy(m)
      mCircleSymbol.TransformBy(m)
   End Sub
End Class
