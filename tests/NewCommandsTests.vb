Imports System.Text.RegularExpressions
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' What the scripts of NewCommandsTests need that no command of the plug-in does yet: a mark's
''' number changed (as the mark editor of Edit will change it) and a bar as the first release wrote
''' it (its xdata without the last six fields, as a drawing saved then holds it).
''' </summary>
Public Class NewCommandsFixtures

    <CommandMethod("MarkNumber")>
    Public Sub MarkNumber()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim mark = doc.Editor.GetEntity(New PromptEntityOptions("Select mark"))
        Dim number = doc.Editor.GetInteger(New PromptIntegerOptions("Number"))
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim values = tr.GetObject(mark.ObjectId, OpenMode.ForWrite).GetXDataForApplication("AReb.Mark").AsArray()
            values(1) = New TypedValue(1071, number.Value)
            tr.GetObject(mark.ObjectId, OpenMode.ForWrite).XData = New ResultBuffer(values)
            tr.Commit()
        End Using
    End Sub

    <CommandMethod("OldLayout")>
    Public Sub OldLayout()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim bar = doc.Editor.GetEntity(New PromptEntityOptions("Select bar"))
        Using tr = doc.Database.TransactionManager.StartTransaction()
            Dim values = tr.GetObject(bar.ObjectId, OpenMode.ForWrite).GetXDataForApplication("AReb.Rebar").AsArray().ToList()
            values.RemoveRange(11, 6)
            tr.GetObject(bar.ObjectId, OpenMode.ForWrite).XData = New ResultBuffer(values.ToArray())
            tr.Commit()
        End Using
    End Sub

End Class
