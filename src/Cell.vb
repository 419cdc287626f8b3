' Abstract base for one cell of a drawn table. It keeps the cell's bounding box and a collection
' of database objects that derived classes fill with the cell's content, and each derived class
' decides IsValid. DrawMe first adds a rectangle traced on the box and then the contained objects,
' both on the BOQ layer, into the block table record the caller names. Dispose disposes the
' contained objects.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebarX

Public MustInherit Class Cell
   Implements IDisposable

   'disegna rettangolo e testo. In derivate: se disegnare i marks.

   Private mBoundingBox As BoundingBox 'rettangolo che contiene la cell
   ''' <summary>
   ''' Starts empty in the constructor; derived classes add to it, and Dispose(True) disposes each
   ''' item it holds.
   ''' </summary>
   Private mDBObjects As DBObjectCollection 'tutto quello che c'è dentro la cell

   Public ReadOnly Property BoundingBox As BoundingBox
      Get
         Return mBoundingBox
      End Get
   End Property


   Public ReadOnly Property DBObjects As DBObjectCollection
      Get
         Return mDBObjects
      End Get
   End Property
   Public MustOverride ReadOnly Property IsValid As Boolean

   ''' <summary>
   ''' Every read builds a new Polyline. Each vertex is inserted at index 0, so the stored order
   ''' ends up top-left, bottom-left, bottom-right, top-right, top-left. The repeated first corner
   ''' closes the outline without setting Closed. Returns Nothing when the cell is invalid.
   ''' </summary>
   Public ReadOnly Property BoxRectangle() As Polyline
      Get
         If IsValid Then
            Dim p As Polyline = New Polyline
            Dim v1 As Point2d = BoundingBox.TopLeftCorner.To2d
            Dim v2 As Point2d = BoundingBox.TopRightCorner.To2d
            Dim v3 As Point2d = BoundingBox.BottomRightCorner.To2d
            Dim v4 As Point2d = BoundingBox.BottomLeftCorner.To2d
            p.AddVertexAt(0, v1, 0, 0, 0)
            p.AddVertexAt(0, v2, 0, 0, 0)
            p.AddVertexAt(0, v3, 0, 0, 0)
            p.AddVertexAt(0, v4, 0, 0, 0)
            p.AddVertexAt(0, v1, 0, 0, 0)
            Return p
         Else
            Return Nothing
         End If
      End Get
   End Property

   Friend Sub New(ByVal boundingBox As BoundingBox)
      mBoundingBox = boundingBox
      mDBObjects = New DBObjectCollection
   End Sub

   Sub DrawBoxOnly(ByVal db As Database, ByVal BTRecordName As String)
      If IsValid Then
         Dim rectangle As Polyline = BoxRectangle
         rectangle.LayerId = Layers.GetId(db, Layers.Key.BOQ)
         Utility.AddToBTR(db, rectangle, BTRecordName)
      End If
   End Sub

   Sub DrawContentOnly(ByVal db As Database, ByVal BTRecordName As String)
      If IsValid Then
         ' Every item is cast to Entity so its layer can be set, so a non-entity in DBObjects
         ' raises an InvalidCastException here.
         For Each dbobj As Entity In DBObjects
            dbobj.LayerId = Layers.GetId(db, Layers.Key.BOQ)
         Next

         Utility.AddToBTR(db, DBObjects, BTRecordName)
      End If

   End Sub

   ''' <summary>
   ''' Box before content; each step checks IsValid on its own, so an invalid cell draws nothing.
   ''' </summary>
   Sub DrawMe(ByVal db As Database, ByVal BTRecordName As String)
      DrawBoxOnly(db, BTRecordName)
      DrawContentOnly(db, BTRecordName)
   End Sub

#Region "IDisposable Support"
   Private disposedValue As Boolean ' To detect redundant calls

   ' IDisposable
   Protected Overridable Sub Dispose(disposing As Boolean)
      If Not Me.disposedValue Then
         If disposing Then
            For Each obj As DBObject In DBObjects
               obj.Dispose()
            Next
            BoxRectangle?.Dispose()
         End If
      End If
      Me.disposedValue = True
   End Sub

   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

End Class
