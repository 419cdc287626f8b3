' Table cell holding lines of text centred in its bounding box; the lines are laid out around the
' origin and then moved onto the box.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class TextCell
   Inherits Cell

   Private mIsvalid As Boolean
   Public Overrides ReadOnly Property IsValid() As Boolean
      Get
         Return mIsvalid
      End Get
   End Property

   Friend Sub New(db As Database, box As BoundingBox, texts As List(Of String))
      MyBase.New(box)
      ' An invalid box gives an invalid cell with no text; an empty list gives a valid cell with
      ' no text.
      If Not box.IsValid Then
         mIsvalid = False
         Return
      End If

      Dim n As Integer = texts.Count
      Dim points As List(Of Point3d) = New List(Of Point3d)

      'building text
      Dim scale As Double = Options.Current.ScaleForBendingSchedule
      Dim h As Double = Options.Current.BendingSchedule.TableTextHeigh_ud(scale)

      Dim translationVector_ud As Vector3d = Vector3d.YAxis.GetNormal
      Dim firstInsertionPoint As Point3d = Point3d.Origin
      Dim gap_ud As Double = 1.5 * h

      For x As Integer = 1 To n
         ' Lines are stacked along Y, centred on the origin with the first line on top, 1.5 text
         ' heights apart. With n = 3 and h = 2 the offsets are +3, 0 and -3.
         points.Add(firstInsertionPoint + ((n - 1) / 2 - (x - 1)) * gap_ud * translationVector_ud)
      Next

      Dim textList As List(Of DBText) = New List(Of DBText)
      For x As Integer = 1 To n
         Dim t As DBText = New DBText()
         t.Height = h
         t.TextString = texts(x - 1)
         t.TextStyleId = Styles.TextStyle.Id(db)
         t.VerticalMode = TextVerticalMode.TextVerticalMid
         t.HorizontalMode = TextHorizontalMode.TextMid
         t.AlignmentPoint = points(x - 1)

         textList.Add(t)

      Next

      ' The rotation is about the origin, where the stack is centred, and comes before the move to
      ' the box centre. In the other order the rotation would swing the text away from the box.
      Dim myRot As Matrix3d = Matrix3d.Rotation(box.Angle_rad, Vector3d.ZAxis, firstInsertionPoint)
      Dim myTrans As Matrix3d = Matrix3d.Displacement((firstInsertionPoint).GetVectorTo(box.Center))

      For Each txt As DBText In textList
         txt.TransformBy(myRot)
         txt.TransformBy(myTrans)
      Next

      'add text
      For Each txt As DBText In textList
         DBObjects.Add(txt)
      Next

      mIsvalid = True

   End Sub

End Class
