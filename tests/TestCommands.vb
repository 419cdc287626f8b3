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

    ''' <summary>Mark: a mark on a bar.</summary>
    <CommandMethod("Mark", CommandFlags.UsePickSet)>
    Public Sub Mark()
        Call New CommandMark().Run()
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
