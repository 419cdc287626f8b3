Imports Autodesk.AutoCAD.ApplicationServices

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' AutoRebar: sets the plug-in going (Run starts it, once per session, as every AutoRebar
    ''' command does) and prints the product's label.
    ''' </summary>
    Public Class CommandX_AutoRebarX
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "AutoRebar"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(vbLf & Versioning.VersionX.AutoRebar.Label & vbLf)
        End Sub

    End Class

End Namespace
