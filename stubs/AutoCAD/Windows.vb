' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Windows): the palette set, a plain WinForms window.
Namespace Autodesk.AutoCAD.Windows

    ''' <summary>A window holding the palette's controls; Visible (from Form) shows or hides it. Hidden until shown.</summary>
    Public Class PaletteSet
        Inherits System.Windows.Forms.Form

        Public Sub New(name As String)
            Me.Name = name
            Text = name
        End Sub
    End Class

End Namespace
