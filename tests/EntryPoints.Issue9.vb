Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Issue 9's commands until src/Commands.vb joins the build: each does what its Commands.vb line
''' does.
''' </summary>
Public Class EntryPointsIssue9

    <CommandMethod("arSettings")>
    Public Sub Settings()
        Dim options As CommandOptions = New CommandOptions
        options.Run()
    End Sub

    ''' <summary>
    ''' Opens the same dialog as arSettings, but with tab index 2 preselected.
    ''' </summary>
    <CommandMethod("addScale")>
    Public Sub AddScale()
        Dim options As CommandOptions = New CommandOptions
        options.SelectionTabIndex = 2
        options.Run()
    End Sub

End Class
