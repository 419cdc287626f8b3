Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Commands

''' <summary>
''' Test commands for the host beside the plug-in's own: the code of the licence-checked
''' commands that runs after their check, and Watch.
''' </summary>
Public Class TestCommands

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
