Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX.Commands

''' <summary>
''' Issue 11's commands until src/Commands.vb joins the build: each does what its Commands.vb line
''' will do, under the same name. BBS runs the schedule the way Commands.vb's BBS line will.
''' </summary>
Public Class EntryPointsIssue11

    <CommandMethod("offRebar")>
    Public Sub offRebar()
        Dim command As New CommandRebar With {.IsOffset = True}
        command.Run()
    End Sub

    <CommandMethod("Stirrup")>
    Public Sub Stirrup()
        Dim command As New CommandX_Stirrup()
        command.Run()
    End Sub

    <CommandMethod("offStirrup")>
    Public Sub offStirrup()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_StirrupX()
        command.Run()
    End Sub

    <CommandMethod("Crosstie")>
    Public Sub Crosstie()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_CrossTieX()
        command.Run()
    End Sub

    <CommandMethod("Crosshair")>
    Public Sub Crosshair()
        Dim command As New zalranex.AutoRebarX.Commands.CommandCrosshairs()
        command.Run()
    End Sub

    <CommandMethod("linCrosshairs")>
    Public Sub linCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = zalranex.AutoRebarX.Crosshairs.Path.Linear, .IsOffset = False}
        command.Run()
    End Sub

    <CommandMethod("arcCrosshairs")>
    Public Sub arcCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = zalranex.AutoRebarX.Crosshairs.Path.Ark, .IsOffset = False}
        command.Run()
    End Sub

    <CommandMethod("cirCrosshairs")>
    Public Sub cirCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = zalranex.AutoRebarX.Crosshairs.Path.Circular, .IsOffset = False}
        command.Run()
    End Sub

    <CommandMethod("offLinCrosshairs")>
    Public Sub offLinCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = zalranex.AutoRebarX.Crosshairs.Path.Linear, .IsOffset = True}
        command.Run()
    End Sub

    <CommandMethod("offArcCrosshairs")>
    Public Sub offArcCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = zalranex.AutoRebarX.Crosshairs.Path.Ark, .IsOffset = True}
        command.Run()
    End Sub

    <CommandMethod("offCirCrosshairs")>
    Public Sub offCirCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = zalranex.AutoRebarX.Crosshairs.Path.Circular, .IsOffset = True}
        command.Run()
    End Sub

    <CommandMethod("LinkCrosshairs", CommandFlags.UsePickSet)>
    Public Sub LinkCrosshairs()
        Dim command As New zalranex.AutoRebarX.Commands.CommandX_LinkCrosshairs()
        command.Run()
    End Sub

    <CommandMethod("BBS")>
    Public Sub BBS()
        Dim command As New CommandBBS()
        command.Run()
    End Sub

End Class
