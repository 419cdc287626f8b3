Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX.Commands

''' <summary>
''' The entry points of issue 12's commands until src/Commands.vb joins the build; each does what
''' its Commands.vb line does.
''' </summary>
Public Class EntryPointsIssue12

    <CommandMethod("AutoRebar")>
    Public Sub AutoRebar()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_AutoRebarX
        command.Run()
    End Sub

    <CommandMethod("Palette")>
    Public Sub Palette()
        Dim paletteCommand As New zalranex.AutoRebarX.Commands.CommandX_Palette
        paletteCommand.Run()
    End Sub

    <CommandMethod("Loop")>
    Public Sub Loop_()
        Dim command As New CommandX_Loop()
        command.Run()
    End Sub

    <CommandMethod("SpiReb")>
    Public Sub Spiral()
        Dim command As New CommandX_Spiral()
        command.Run()
    End Sub

    <CommandMethod("TraceLinks")>
    Public Sub TraceLinks()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_TraceLinks
        command.Run()
    End Sub

    <CommandMethod("HideLinks")>
    Public Sub HideLinks()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_HideLinks
        command.Run()
    End Sub

    <CommandMethod("TraceConflicts")>
    Public Sub TraceConflicts()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_TraceConflicts
        command.Run()
    End Sub

    <CommandMethod("HideConflicts")>
    Public Sub HideConflicts()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_HideConflicts
        command.Run()
    End Sub

    <CommandMethod("RemoveGaps")>
    Public Sub RemoveGaps()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_RemoveGaps
        command.Run()
    End Sub

    <CommandMethod("Upgrade")>
    Public Sub Upgrade()
        Dim command As New CommandX_Upgrade
        command.Run()
    End Sub

End Class
