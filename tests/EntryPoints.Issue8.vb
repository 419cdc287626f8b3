Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX.Commands

''' <summary>
''' Temporary entry points for the commands of issue 8 that nothing else reaches yet, each doing
''' what its line in src/Commands.vb does. They go when Commands.vb joins the build.
''' </summary>
Public Class EntryPointsIssue8

    <CommandMethod("polRebar", CommandFlags.UsePickSet)>
    Public Sub PolRebar()
        Dim command As New CommandPRebar
        command.Run()
    End Sub

    <CommandMethod("Chair")>
    Public Sub Chair()
        Dim options As CommandChair = New CommandChair
        options.Run()
    End Sub

    <CommandMethod("BBS")>
    Public Sub BBS()
        Dim command As New CommandBBS With {.Inclusion = Include.All}
        command.Run()
    End Sub

    <CommandMethod("selBBS", CommandFlags.UsePickSet)>
    Public Sub SelBBS()
        Dim command As New CommandBBS With {.Inclusion = Include.Selection}
        command.Run()
    End Sub

    <CommandMethod("BarList")>
    Public Sub BarList()
        Dim command As New CommandBarList With {.Inclusion = Include.All}
        command.Run()
    End Sub

    <CommandMethod("selBarList", CommandFlags.UsePickSet)>
    Public Sub SelBarList()
        Dim command As New CommandBarList With {.Inclusion = Include.Selection}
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

    <CommandMethod("ExplodeSel", CommandFlags.UsePickSet)>
    Public Sub ExplodeSel()
        Dim command As New CommandExplodeSelected()
        command.Run()
    End Sub

End Class
