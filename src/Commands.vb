' Registers the plug-in's AutoCAD commands. Each CommandMethod attribute binds a command name to a
' method that creates a fresh command object, sets any options through an object initializer, and
' calls Run. Because every invocation builds a new instance, nothing carries over between runs.
' Several command names share one class and differ only in the properties they set, such as
' IsOffset, FlagPath or Inclusion. Commands marked UsePickSet can use objects the user selected
' before starting them.
#Region "Imports"
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX.Commands
#End Region
Public Class Commands
#Region "Crea"
    ''' <summary>
    ''' The typed command name comes from the attribute, not from the method name.
    ''' </summary>
    <CommandMethod("AutoRebar")> _
    Public Sub AutoRebar()
        Dim command As New AutoRebarX.Commands.CommandX_AutoRebarX
        command.Run()
    End Sub
    <CommandMethod("Palette")>
    Public Sub Palette()
        Dim paletteCommand As New zalranex.AutoRebarX.Commands.CommandX_Palette
        paletteCommand.Run()
    End Sub

    <CommandMethod("arSettings")>
    Public Sub Settings()
        Dim options As CommandOptions = New CommandOptions
        options.Run()
    End Sub

    <CommandMethod("addScale")>
    Public Sub AddScale()
        Dim options As CommandOptions = New CommandOptions
        ' addScale runs the same CommandOptions as arSettings and differs only in setting
        ' SelectionTabIndex to 2.
        options.SelectionTabIndex = 2
        options.Run()
    End Sub

    <CommandMethod("Rebar")> _
    Public Sub Rebar()
        Dim command As New CommandRebar()
        command.Run()
    End Sub
    <CommandMethod("offRebar")> _
    Public Sub OffRebar()
        ' offRebar reuses CommandRebar with IsOffset set, so both commands share one
        ' implementation.
        Dim command As New CommandRebar With {.IsOffset = True}
        command.Run()
    End Sub
    ''' <summary>
    ''' UsePickSet lets polRebar act on a selection made before the command starts.
    ''' </summary>
    <CommandMethod("polRebar", CommandFlags.UsePickSet)> _
    Public Sub PolRebar()
        Dim command As New CommandPRebar
        command.Run()
    End Sub

    <CommandMethod("Stirrup")> _
    Public Sub Stirrup()
        Dim command As New CommandX_Stirrup()
        command.Run()
    End Sub

    <CommandMethod("offStirrup")>
    Public Sub OffStirrup()
        Dim command As New AutoRebarX.Commands.CommandX_StirrupX
        command.Run()
    End Sub

    <CommandMethod("Loop")> _
    Public Sub Loop_()
        Dim command As New CommandX_Loop()
        command.Run()
    End Sub
    <CommandMethod("Crosstie")>
    Public Sub Tie()
        Dim command As New AutoRebarX.Commands.CommandX_CrossTieX()
        command.Run()
    End Sub

    <CommandMethod("Chair")> _
    Public Sub Chair()
        Dim command As CommandChair = New CommandChair
        command.Run()
    End Sub

    <CommandMethod("Crosshair")> _
    Public Sub SecBar()
        ' Crosshair uses CommandCrosshairs, which is a different class from the FlagPath-based
        ' crosshairs commands below.
        Dim command As New AutoRebarX.Commands.CommandCrosshairs
        command.Run()
    End Sub

    <CommandMethod("linCrosshairs")>
    Public Sub LinCross()
        ' The six commands from here to offCirCrosshairs all use CommandX_Crosshairs. Each one
        ' sets FlagPath to Linear, Ark or Circular and IsOffset to False or True, so together they
        ' cover every combination of the two.
        Dim command As New AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = AutoRebarX.Crosshairs.Path.Linear, .IsOffset = False}
        command.Run()
    End Sub
    <CommandMethod("arcCrosshairs")>
    Public Sub ArcCross()
        Dim command As New AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = AutoRebarX.Crosshairs.Path.Ark, .IsOffset = False}
        command.Run()
    End Sub
    <CommandMethod("cirCrosshairs")>
    Public Sub CirCross()
        Dim command As New AutoRebarX.Commands.CommandX_Crosshairs With {.FlagPath = AutoRebarX.Crosshairs.Path.Circular, .IsOffset = False}
        command.Run()
    End Sub
    <CommandMethod("offLinCrosshairs")>
    Public Sub OffLinCrosshairs()
        Dim command As New AutoRebarX.Commands.CommandX_Crosshairs With {.IsOffset = True, .FlagPath = AutoRebarX.Crosshairs.Path.Linear}
        command.Run()
    End Sub
    <CommandMethod("offArcCrosshairs")>
    Public Sub OffArcCrosshairs()
        Dim command As New AutoRebarX.Commands.CommandX_Crosshairs With {.IsOffset = True, .FlagPath = AutoRebarX.Crosshairs.Path.Ark}
        command.Run()
    End Sub
    <CommandMethod("offCirCrosshairs")>
    Public Sub OffCirCrosshairs()
        Dim command As New AutoRebarX.Commands.CommandX_Crosshairs With {.IsOffset = True, .FlagPath = AutoRebarX.Crosshairs.Path.Circular}
        command.Run()
    End Sub

    <CommandMethod("SpiReb")> _
    Public Sub Spiral()
        Dim command As New CommandX_Spiral()
        command.Run()
    End Sub
    <CommandMethod("Mark", CommandFlags.UsePickSet)>
    Public Sub Mark()
        Dim command As New CommandMark
        command.Run()
    End Sub
    <CommandMethod("LinkDimension", CommandFlags.UsePickSet)>
    Public Sub LinkDimension()
        Dim command As New CommandLink
        command.Run()
    End Sub
    <CommandMethod("LinkCrosshairs", CommandFlags.UsePickSet)>
    Public Sub LinkCrosshairs()
        Dim command As New AutoRebarX.Commands.CommandX_LinkCrosshairs
        command.Run()
    End Sub
    <CommandMethod("Callout", CommandFlags.UsePickSet)>
    Public Sub Callout()
        Dim command As New CommandCall()
        command.Run()
    End Sub
    <CommandMethod("BBS")>
    Public Sub BBS()
        ' BBS and BarList take Inclusion All. Their sel variants take Selection, and only those
        ' variants carry UsePickSet, so a preselection can feed them.
        Dim command As New CommandBBS With {.Inclusion = AutoRebarX.Commands.Include.All}
        command.Run()
    End Sub
    <CommandMethod("selBBS", CommandFlags.UsePickSet)> _
    Public Sub SelBBS()
        Dim command As New CommandBBS With {.Inclusion = AutoRebarX.Commands.Include.Selection}
        command.Run()
    End Sub
    <CommandMethod("BarList")>
    Public Sub BarList()
        Dim command As New CommandBarList With {.Inclusion = AutoRebarX.Commands.Include.All}
        command.Run()
    End Sub
    <CommandMethod("selBarList", CommandFlags.UsePickSet)>
    Public Sub SelBarList()
        Dim command As New CommandBarList With {.Inclusion = AutoRebarX.Commands.Include.Selection}
        command.Run()
    End Sub

#End Region

#Region "Modifica"
    ''' <summary>
    ''' Edit through ExplodeSel carry UsePickSet; the remaining commands in this region do not.
    ''' </summary>
    <CommandMethod("Edit", CommandFlags.UsePickSet)>
    Public Sub Edit()
        Dim command As New CommandArEdit
        command.Run()
    End Sub

    <CommandMethod("Append", CommandFlags.UsePickSet)>
    Public Sub Append()
        ' Append runs CommandAppend, which extends a rebar polyline by one vertex at its nearer
        ' end.
        Dim command As New CommandAppend()
        command.Run()
    End Sub
    <CommandMethod("Remove", CommandFlags.UsePickSet)>
    Public Sub Remove()
        Dim command As New CommandRemove()
        command.Run()
    End Sub
    <CommandMethod("EditScale", CommandFlags.UsePickSet)>
    Public Sub EditScale()
        Dim command As New CommandeEditScale
        command.Run()
    End Sub
    <CommandMethod("ExplodeSel", CommandFlags.UsePickSet)> _
    Public Sub ExplodeSel()
        Dim command As New CommandExplodeSelected()
        command.Run()
    End Sub
    <CommandMethod("ExplodeAll")> _
    Public Sub ExplodeAll()
        Dim command As New CommandExplodeAll
        command.Run()
    End Sub
    ''' <summary>
    ''' TraceLinks and HideLinks, like TraceConflicts and HideConflicts, are separate command
    ''' classes rather than one class with a flag.
    ''' </summary>
    <CommandMethod("TraceLinks")>
    Public Sub TraceLinks()
        Dim command As New AutoRebarX.Commands.CommandX_TraceLinks
        command.Run()
    End Sub
    <CommandMethod("HideLinks")>
    Public Sub HideLinks()
        Dim command As New AutoRebarX.Commands.CommandX_HideLinks
        command.Run()
    End Sub
    <CommandMethod("TraceConflicts")>
    Public Sub TraceConflicts()
        Dim command As New AutoRebarX.Commands.CommandX_TraceConflicts
        command.Run()
    End Sub
    <CommandMethod("HideConflicts")>
    Public Sub HideConflicts()
        Dim command As New AutoRebarX.Commands.CommandX_HideConflicts
        command.Run()
    End Sub
    <CommandMethod("RemoveGaps")>
    Public Sub RemoveGaps()
        Dim command As New AutoRebarX.Commands.CommandX_RemoveGaps
        command.Run()
    End Sub

    <CommandMethod("Upgrade")>
    Public Sub Upgrade()
        Dim command As New CommandX_Upgrade
        command.Run()
    End Sub
#End Region
    <CommandMethod("arLicense")>
    Public Sub ArebLicense()
        ' arLicense sits outside both regions and runs CommandLicenseX through the same Run
        ' pattern.
        Dim licenseCommand As New AutoRebarX.CommandLicenseX
        licenseCommand.Run()
    End Sub

End Class
