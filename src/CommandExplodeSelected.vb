' Explodes AutoRebar entities: a preselection is used as it stands, and only without one is the
' user asked to select AutoRebar entities, a cancelled prompt ending the command.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class CommandExplodeSelected

    Public Shared Sub Run()
        zalranex.AutoRebarX.Commands.CommandX.Start()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim result As EditorInput.PromptSelectionResult = doc.Editor.SelectImplied

        If result.Status <> EditorInput.PromptStatus.OK Then
            result = EditorAutoRebar.SelectAutoRebarEntities(doc)
            If result.Status <> EditorInput.PromptStatus.OK Then Exit Sub
        End If

        Utility.ExplodeAutoRebarEntities(doc.Database, result.Value.GetObjectIds)

    End Sub
End Class
