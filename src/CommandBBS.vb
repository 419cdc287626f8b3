Imports Autodesk.AutoCAD.ApplicationServices
Imports zalranex.AutoRebarX.Commands
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class CommandBBS
   Inherits CommandX

   ''' <summary>
   ''' Which marks make the table: all of them (BBS) or the selected ones (selBBS).
   ''' </summary>
   Public Property Inclusion As Include

   Protected Overrides ReadOnly Property CommandName As String
      Get
         Return "BBS"
      End Get
   End Property

   Protected Overrides ReadOnly Property TargetLayerId As ObjectId?
      Get
         Return zalranex.AutoRebarX.Layers.GetId(HostApplicationServices.WorkingDatabase, zalranex.AutoRebarX.Layers.Key.BOQ)
      End Get
   End Property

   Protected Overrides Sub Implementation()
      Dim doc As Document = Application.DocumentManager.MdiActiveDocument
      Dim db As Database = doc.Database
      Dim btrName As String = Constants.BBS_BTR_Name
      AddBTR(db, btrName)

      ' The block reference is inserted only the first time. Later runs redraw the definition, so
      ' existing references update in place. Cancelling the point prompt ends the command before
      ' anything is cleared.
      If Not ContainsBlockReferences(db, btrName) Then
         Dim res As PromptPointResult = EditorAutoRebar.GetInsertionPoint(False)
         If res.Status = PromptStatus.OK Then
            Dim ip As Point3d = res.Value.ToGlobal(doc)
            Dim r As Double = doc.UcsAngle
            InsertBlock(db, CurrentSpaceName(db), ip, r, btrName, 1, 1, 1)
         Else
            Return
         End If

      End If

      Dim myBBS As BBS
      Dim myBBSInputList As List(Of BBSInput)

      myBBSInputList = GetBBSInputs(doc)
      ' A cancelled or empty selection (selBBS) ends the command before anything is cleared, as
      ' a cancelled point does.
      If SelectionCancelled Then Return

      ' Cleared so that content from a previous run does not remain.
      ClearBTR(db, btrName)

      ' Drawn at the origin with no rotation inside the block. Placement and rotation come from
      ' the block reference.
      myBBS = New BBS(db, myBBSInputList, New Point3d(0.0, 0.0, 0.0), 0.0)

      myBBS.DrawMe(btrName)

      ' Regen makes existing references show the rebuilt definition.
      doc.Editor.Regen()

   End Sub


   Function GetBBSInputs(ByVal doc As Document) As List(Of BBSInput)
      Dim db As Database = doc.Database
      ' Keyed by mark number, so each number yields one schedule row.
      Dim cmdDictionary As New Dictionary(Of Integer, BBSInput)
      Dim selectedIds As ObjectId() = GetSelectedIds(doc)
      Dim psrAll As PromptSelectionResult = EditorAutoRebar.SelectAllMarks(doc)
      If psrAll.Status = PromptStatus.OK Then
         Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = doc.TransactionManager.StartTransaction

            For Each obj As ObjectId In psrAll.Value.GetObjectIds
               If selectedIds IsNot Nothing AndAlso Not selectedIds.Contains(obj) Then Continue For
               ' Expects SelectAllMarks to return only lines. Any other object type fails this
               ' cast.
               Dim myLine As Line = obj.GetObject(OpenMode.ForRead)
               Dim m As Mark = Mark.GetMark(db, myLine)
               AddToDictionary(cmdDictionary, m, db)
            Next

            tr.Commit()
         End Using
      End If

      Return GetListFromDictionary(cmdDictionary)
   End Function

   ''' <summary>
   ''' With Include.Selection, the pick-first set or, when there is none, the marks the user
   ''' selects; Nothing with Include.All. A cancelled or empty selection holds no mark.
   ''' </summary>
   Private Function GetSelectedIds(ByVal doc As Document) As ObjectId()
      If Inclusion = Include.All Then Return Nothing
      Dim res As PromptSelectionResult = doc.Editor.SelectImplied
      If res.Status <> PromptStatus.OK Then
         Dim filter As New SelectionFilter({New TypedValue(DxfCode.Start, "LINE"), New TypedValue(DxfCode.ExtendedDataRegAppName, "AReb.Mark")})
         res = doc.Editor.GetSelection(New PromptSelectionOptions With {.MessageForAdding = "Select marks"}, filter)
      End If
      SelectionCancelled = res.Status <> PromptStatus.OK
      If res.Status <> PromptStatus.OK Then Return New ObjectId() {}
      Return res.Value.GetObjectIds
   End Function

   ''' <summary>
   ''' Whether GetBBSInputs met a cancelled or empty selection (selBBS, selBarList).
   ''' </summary>
   Friend Property SelectionCancelled As Boolean

   Private Sub AddToDictionary(ByRef myDictionary As Dictionary(Of Integer, BBSInput), myMark As Mark, db As Database)
      ' If a mark with the same number points to the same pair of rebars, in either order, its bar
      ' count is added. Its notes are appended with "; " unless already contained. A different
      ' pair triggers an alert and is dropped, so the mark met first in selection order wins.
      If myDictionary.ContainsKey(myMark.MarkNumber) Then
         Dim oldMark As Mark = myDictionary(myMark.MarkNumber).Mark

         If myMark.RebarHandle1 = oldMark.RebarHandle1 And myMark.RebarHandle2 = oldMark.RebarHandle2 Or
            myMark.RebarHandle1 = oldMark.RebarHandle2 And myMark.RebarHandle2 = oldMark.RebarHandle1 Then
            'hi ha dos Marks que apunten al mateix parell de rebars. suma quantitats. 
            oldMark.NumberOfBars += myMark.NumberOfBars
            'I concatena les notes, si no són ja contingudes
            If Not oldMark.Notes.Contains(myMark.Notes) Then oldMark.Notes = oldMark.Notes & "; " & myMark.Notes

         Else
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            'hi ha un conflit. Dos marks indicate differents rebars amb el mateix numero:
            Application.ShowAlertDialog("WARNING: a conflit of Mark numbers has been detected. Two Marks share the same position n. " & oldMark.MarkNumber & " but they refer to different Rebars. The duplicate Mark has been excluded from the Bending Schedule. Please resolve the conflict to complete the BBS.")
         End If
      Else
         ' Variable marks refer to two rebars. Others use only the first handle.
         If myMark.IsVariable Then
            Dim rebar1 As Rebar = Rebar.TryToGetRebarFromHandle(db, myMark.RebarHandle1)
            Dim rebar2 As Rebar = Rebar.TryToGetRebarFromHandle(db, myMark.RebarHandle2)
            Dim input As New BBSInput(rebar1, rebar2, myMark)
            myDictionary.Add(myMark.MarkNumber, input)
         Else
            Dim rebar1 As Rebar = Rebar.TryToGetRebarFromHandle(db, myMark.RebarHandle1)
            Dim input As New BBSInput(rebar1, myMark)
            myDictionary.Add(myMark.MarkNumber, input)
         End If
      End If
   End Sub

   ''' <summary>
   ''' Rows follow dictionary enumeration order, not mark-number order.
   ''' </summary>
   Private Function GetListFromDictionary(ByVal dic As Dictionary(Of Integer, BBSInput)) As List(Of BBSInput)
      Dim res As New List(Of BBSInput)

      For Each myinput In dic.Values
         res.Add(myinput)
      Next

      Return res
   End Function

End Class
