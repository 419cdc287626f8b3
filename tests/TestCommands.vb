Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Test commands for the host beside the plug-in's own: the code of the licence-checked
''' commands that runs after their check, and Watch.
''' </summary>
Public Class TestCommands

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
