' Edit command for objects tagged by a registered application name. It takes a single pick-first
' object or prompts for one, then sends a recognised object to the editor chosen by that name.
' Anything else falls back to the host's own editing commands. Rebar and stirrup edits read the
' object's extended data into a modal form and write it back only when the form returns OK, all
' inside one transaction.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Xdata
Imports zalranex.AutoRebarX.Commands

Public Class CommandArEdit
   Inherits CommandX

   Protected Overrides ReadOnly Property CommandName As String
      Get
         Return "Edit"
      End Get
   End Property

   Protected Overrides Sub Implementation()
      Dim doc As Document = Application.DocumentManager.MdiActiveDocument


      Dim entId As ObjectId
      Dim regAppName As String = ""
      Dim isAutoRebar As Boolean

      ' A pick-first set with more than one object is never treated as recognised, so it goes to
      ' ExecuteStandardCommands. Without a pick-first set the user is prompted instead.
      Dim psr As PromptSelectionResult = doc.Editor.SelectImplied()
      If psr.Status = PromptStatus.OK Then
         If psr.Value.Count = 1 Then
            entId = psr.Value(0).ObjectId
            isAutoRebar = Tools.IsEntityXOpenClose(entId, regAppName)
         End If
      Else
         Dim ArResult As AREntityResult = EditorAutoRebar.GetAutoRebarObject()
         If ArResult.PromptEntityResult.Status = PromptStatus.OK Then
            entId = ArResult.PromptEntityResult.ObjectId
            regAppName = ArResult.RegAppName
            isAutoRebar = True
         End If
      End If

      If isAutoRebar Then
         EditAutoRebarObject(entId, regAppName)
      Else
         ' Only a pick-first set reaches the standard commands; a cancelled prompt ends here with
         ' nothing done.
         If psr.Status = PromptStatus.OK Then
            ExecuteStandardCommands(doc, psr.Value.GetObjectIds)
         End If
      End If

   End Sub


   Private Shared Sub EditAutoRebarObject(ByVal entId As ObjectId, ByVal regAppName As String)

      ' Nothing happens when CanEdit refuses the name or when the name matches none of the cases
      ' below.
      If Versioning.VersionX.CanEdit(regAppName) Then

         Select Case regAppName
            Case "AReb.Rebar"
               EditRebarX(entId)

            Case "AReb.Stirrup"
               EditStirrupX(entId)

            Case Else
               Dim commandX_Edit As New zalranex.AutoRebarX.Commands.CommandX_Edit
               Select Case regAppName
                  Case "AReb.SecBar"
                     commandX_Edit.EditCrosshair(entId)

                  Case "AReb.SecBars"
                     commandX_Edit.EditCrosshairs(entId)

                  Case "AReb.Loop"
                     commandX_Edit.EditLoop(entId)

                  Case "AReb.Spiral"
                     commandX_Edit.EditSpiral(entId)

                  Case "AReb.Mark"
                     commandX_Edit.EditMarkX(entId)

                  Case "AReb.Call"
                     commandX_Edit.EditCallX(entId)

               End Select

         End Select
      End If

   End Sub

   Private Shared Sub ExecuteStandardCommands(ByVal doc As Document, ByVal objectIds As ObjectId())
      ' A single polyline opens PEDIT; any other selection, including several polylines, opens
      ' Quick Properties.
      If objectIds.Count = 1 And objectIds(0).ObjectClass = RXObject.GetClass(GetType(Polyline)) Then
         doc.Editor.Command("_.pedit")
      Else
         doc.Editor.Command("_.quickproperties")
      End If
   End Sub

   Public Shared Sub EditRebarX(ByVal entId As ObjectId)

      Dim db As Database = entId.Database
      Dim x As New XdataRebar

      Using t As Transaction = db.TransactionManager.StartTransaction()

         Dim obj As DBObject = entId.GetObject(OpenMode.ForRead)
         x.Read(obj)

         Using form As New FormEditRebar
            form.Read(x)

            ' The dialog is modal, so the transaction stays open while the user edits. Values are
            ' written back only on OK, and the commit runs either way.
            If Application.ShowModalDialog(form) = DialogResult.OK Then
               form.Write(x)
               x.Write(entId)
            End If
         End Using

         t.Commit()
      End Using
   End Sub

   Public Shared Sub EditStirrupX(ByVal entId As ObjectId)
      Dim db As Database = entId.Database
      Dim x As New XdataStirrupX

      Using t As Transaction = db.TransactionManager.StartTransaction()

         Dim obj As DBObject = entId.GetObject(OpenMode.ForRead)
         x.Read(obj)

         ' Same flow as EditRebarX, with the stirrup data class, another title and trim-ends
         ' disabled.
         Using form As New FormEditRebar With {.Text = "Edit Stirrup", .Disable_TrimEnds = True}
            form.Read(x)

            If Application.ShowModalDialog(form) = DialogResult.OK Then
               form.Write(x)
               x.Write(entId)
            End If
         End Using

         t.Commit()
      End Using
   End Sub


End Class
