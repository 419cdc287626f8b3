Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Commands

''' <summary>
''' The entry points the drawing-core tests run through the host until src/Commands.vb joins the
''' build. Each does what its Commands.vb line will do (DESIGN.md "The joins").
''' </summary>
Public Class TestCommands

    ''' <summary>Rebar: a bar by vertices.</summary>
    <CommandMethod("Rebar")>
    Public Sub Rebar()
        Call New CommandRebar().Run()
    End Sub

    ''' <summary>Append: a vertex at the nearer end of a bar.</summary>
    <CommandMethod("Append", CommandFlags.UsePickSet)>
    Public Sub Append()
        Call New CommandAppend().Run()
    End Sub

    ''' <summary>Mark: stands for CommandX_Mark (a later issue), see MarkCommand.</summary>
    <CommandMethod("Mark", CommandFlags.UsePickSet)>
    Public Sub Mark()
        Call New MarkCommand().Run()
    End Sub

    ''' <summary>Setting: stands for arSettings and the palette, which write the settings; see SettingCommand.</summary>
    <CommandMethod("Setting")>
    Public Sub Setting()
        Call New SettingCommand().Run()
    End Sub

    ''' <summary>The code of Callout and LinkDimension that runs after their licence check.</summary>
    <CommandMethod("PlaceCallout")>
    Public Sub PlaceCallout()
        CommandCall.PlaceCallout()
    End Sub

    <CommandMethod("LinkMarkToDimension")>
    Public Sub LinkMarkToDimension()
        Call New CommandLink().LinkMarkToDimension()
    End Sub

    ''' <summary>Watch: stands for the screen; from now on every object AutoCAD redraws because it was modified is written as "Redrawn HANDLE".</summary>
    <CommandMethod("Watch")>
    Public Sub Watch()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        AddHandler doc.Database.ObjectModified, Sub(s, e) doc.Editor.WriteMessage("Redrawn " & e.DBObject.Handle.ToString() & vbLf)
    End Sub

End Class

''' <summary>
''' A mark on one bar as J11 traces it: "Select rebar:", the insertion point, the end point, the
''' first free mark number, one bar (GroupingData's defaults), drawn in the bars' mode. Mark's
''' constructors are Friend, as they are for the src command that will call them, so they are
''' reached here by reflection.
''' </summary>
Public Class MarkCommand
    Inherits CommandX

    Protected Overrides ReadOnly Property CommandName As String
        Get
            Return "Mark"
        End Get
    End Property

    Protected Overrides Sub Implementation()
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim bar = EditorAutoRebar.GetRebar()
        If bar.Status <> PromptStatus.OK Then Return
        Dim start = EditorAutoRebar.GetInsertionPoint(False)
        If start.Status <> PromptStatus.OK Then Return
        Dim [end] = EditorAutoRebar.GetEndPoint(EditorAutoRebar.GetMyPromptPointOptions(start.Value))
        If [end].Status <> PromptStatus.OK Then Return
        Dim number = zalranex.AutoRebar.Mark.GetFreeMarkNumber(doc, Options.Current.Mark.StartingMark)
        Dim group = Activator.CreateInstance(GetType(GroupingData), True)
        Using m = CType(Activator.CreateInstance(GetType(Mark), BindingFlags.Instance Or BindingFlags.NonPublic, Nothing,
                {doc.Database, number, group, bar.ObjectId.Handle, "", Utility.ToGlobal(start.Value, doc), Utility.ToGlobal([end].Value, doc),
                 Options.Current.Scale, Options.Current.Rebar.IsOverruling}, Nothing), Mark)
            m.DrawMe()
        End Using
    End Sub

End Class

''' <summary>
''' Writes one setting, by its Store.Item name, for the rest of the session: for example
''' IsOverruling (Options.Current.Rebar.IsOverruling: bars overruled or static) or the palette's
''' RebarSpecialEndStart. A CommandX, as arSettings is, so the saved settings are read first.
''' </summary>
Public Class SettingCommand
    Inherits CommandX

    Protected Overrides ReadOnly Property CommandName As String
        Get
            Return "Setting"
        End Get
    End Property

    Protected Overrides Sub Implementation()
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        Dim name = ed.GetString(New PromptStringOptions("Setting"))
        Dim value = ed.GetString(New PromptStringOptions("Value"))
        If name.Status = PromptStatus.OK AndAlso value.Status = PromptStatus.OK Then
            Store.Set([Enum].Parse(GetType(Store.Item), name.StringResult), value.StringResult)
        End If
    End Sub

End Class
