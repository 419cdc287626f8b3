Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebar

''' <summary>
''' The entry point of issue 10 until src/Commands.vb joins the build: Edit, as its Commands.vb line.
''' </summary>
Public Class EntryPointsIssue10

    <CommandMethod("Edit", CommandFlags.UsePickSet)>
    Public Sub Edit()
        Dim command As New CommandArEdit()
        command.Run()
    End Sub

End Class
