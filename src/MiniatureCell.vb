' Table cell that holds a drawing of one rebar. The constructor builds a Miniature of the bar
' inside the cell's bounding box. Only when it is valid are its objects copied into DBObjects, so
' the base class draws and disposes them. An invalid miniature leaves the cell invalid and empty.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class MiniatureCell
   Inherits Cell

   Private mMiniature As Miniature
   Private mRebar As Rebar
   Private mIsValid As Boolean

   Public ReadOnly Property Miniature As Miniature
      Get
         Return mMiniature
      End Get
   End Property

   Public ReadOnly Property Rebar As Rebar
      Get
         Return mRebar
      End Get
   End Property

   Public Overrides ReadOnly Property IsValid As Boolean
      Get
         Return mIsValid
      End Get
   End Property

   Friend Sub New(boundingBox As BoundingBox, myRebar As Rebar)
      MyBase.New(boundingBox)
      mRebar = myRebar
      setMiniature()
      If Me.Miniature.IsValid Then
         mIsValid = True
         For Each obj As DBObject In Me.Miniature.DBObjects
            DBObjects.Add(obj)
         Next
      End If


   End Sub

   ''' <summary>
   ''' Built only once. The gap is scaled by the bending-schedule scale, the same scale the table text
   ''' uses.
   ''' </summary>
   Private Sub setMiniature()

      Dim scale As Double = Options.Current.ScaleForBendingSchedule
      ' The Nothing check keeps a second call from replacing an existing miniature.
      If mMiniature Is Nothing Then
         mMiniature = New Miniature(mRebar, BoundingBox, Options.Current.BendingSchedule.Gap_ud(scale))
      End If

   End Sub

End Class
