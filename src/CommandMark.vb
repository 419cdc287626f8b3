Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports zalranex.AutoRebarX.Commands

''' <summary>
''' Command that marks a bar: the bar, the insertion point (or Variable and a second bar), the end
''' point. The mark takes the first free number from the starting mark.
''' </summary>
Public Class CommandMark
   Inherits CommandX

   Protected Overrides ReadOnly Property CommandName As String
      Get
         Return "Mark"
      End Get
   End Property

   ''' <summary>
   ''' A single preselected bar is used and the bar prompt is skipped. Esc or Enter at any step
   ''' ends the command without drawing.
   ''' </summary>
   Protected Overrides Sub Implementation()
      Dim doc As Document = Application.DocumentManager.MdiActiveDocument
      Dim rebarId As ObjectId = ObjectId.Null
      Dim rebar2Id As ObjectId = ObjectId.Null

      Dim resultSelectImplied As PromptSelectionResult = doc.Editor.SelectImplied
      If resultSelectImplied.Status = PromptStatus.OK AndAlso resultSelectImplied.Value.Count = 1 Then
         Using t As Transaction = doc.TransactionManager.StartTransaction
            Dim ent As Entity = CType(resultSelectImplied.Value.Item(0).ObjectId.GetObject(OpenMode.ForRead), Entity)
            If TypeOf ent Is Polyline AndAlso XdataRebar.ContainsRebarXData(CType(ent, Polyline)) Then rebarId = ent.Id
            t.Commit()
         End Using
      End If

      If rebarId.IsNull Then
         Dim resRebar As PromptEntityResult = EditorAutoRebar.GetRebar()
         If resRebar.Status <> PromptStatus.OK Then Exit Sub
         rebarId = resRebar.ObjectId
      End If

      Dim startPoint As Point3d
      Dim cosaFare As DaFare = DaFare.startPoint
      Do
         Select Case cosaFare
            Case DaFare.startPoint
               ' Variable is offered until a second bar is chosen.
               Dim resStart As PromptPointResult = EditorAutoRebar.GetInsertionPoint(rebar2Id.IsNull)
               Select Case resStart.Status
                  Case PromptStatus.OK
                     startPoint = resStart.Value
                     cosaFare = DaFare.endPoint
                  Case PromptStatus.Keyword
                     cosaFare = DaFare.secondRebar
                  Case Else
                     Exit Sub
               End Select
            Case DaFare.secondRebar
               Dim resRebar2 As PromptEntityResult = EditorAutoRebar.Get2ndRebar()
               If resRebar2.Status <> PromptStatus.OK Then Exit Sub
               rebar2Id = resRebar2.ObjectId
               cosaFare = DaFare.startPoint
            Case DaFare.endPoint
               Dim resEnd As PromptPointResult = EditorAutoRebar.GetEndPoint(EditorAutoRebar.GetMyPromptPointOptions(startPoint))
               If resEnd.Status <> PromptStatus.OK Then Exit Sub
               DrawMark(doc, rebarId, rebar2Id, Utility.ToGlobal(startPoint, doc), Utility.ToGlobal(resEnd.Value, doc))
               Exit Sub
         End Select
      Loop
   End Sub

   ''' <summary>
   ''' One bar (GroupingData's defaults) with no notes, at the current scale, in the bars' mode.
   ''' </summary>
   Private Shared Sub DrawMark(doc As Document, rebarId As ObjectId, rebar2Id As ObjectId, startPoint As Point3d, endPoint As Point3d)
      Dim number As Integer = Mark.GetFreeMarkNumber(doc, Options.Current.Mark.StartingMark)
      Dim m As Mark
      If rebar2Id.IsNull Then
         m = New Mark(doc.Database, number, New GroupingData(), rebarId.Handle, "", startPoint, endPoint, Options.Current.Scale, Options.Current.Rebar.IsOverruling)
      Else
         m = New Mark(doc.Database, number, New GroupingData(), rebarId.Handle, rebar2Id.Handle, "", startPoint, endPoint, Options.Current.Scale, Options.Current.Rebar.IsOverruling)
      End If
      Using m
         m.DrawMe()
      End Using
   End Sub

   Friend Shared Sub Palette_Button_Mark_click(sender As Object, e As EventArgs)
      Dim doc As Document = Application.DocumentManager.MdiActiveDocument
      ' Focus moves to the drawing so the queued command runs there. The trailing space acts as
      ' Enter.
      Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
      doc.SendStringToExecute("MARK ", True, False, True)
   End Sub

   Private Enum DaFare
      startPoint = 0
      secondRebar = 1
      endPoint = 2
   End Enum
End Class
