' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Internal): the utilities the plug-in calls.
Namespace Autodesk.AutoCAD.Internal

    Public NotInheritable Class Utils
        Private Sub New()
        End Sub

        ''' <summary>Gives the focus back to the drawing window; there is none here, so it does nothing.</summary>
        Public Shared Sub SetFocusToDwgView()
        End Sub
    End Class

End Namespace
