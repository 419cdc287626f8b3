''' <summary>
''' Trial-version warning dialog: the caller sets AlertObject and AlertType before showing it, and
''' on Load these two values pick the object word and the warning text. The upgrade link opens a web
''' page and then closes the dialog.
''' </summary>
Public Class FormVersion
    Private mAlertObject As Utility.TypeOfAutoRebarObject
    Private mAlertType As Version.AlertType

    Public Property AlertObject As Utility.TypeOfAutoRebarObject
        Get
            Return mAlertObject
        End Get
        Set(value As Utility.TypeOfAutoRebarObject)
            mAlertObject = value
        End Set
    End Property

    Public Property AlertType As Version.AlertType
        Get
            Return mAlertType
        End Get
        Set(value As Version.AlertType)
            mAlertType = value
        End Set
    End Property

    Private Sub FormVersion_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim strObject As String
        ' Only Rebar, Mark and MarkCall get a word; any other value leaves it empty, so the limit
        ' message reads "a limited number of  to be drawn".
        Select Case mAlertObject
            Case Utility.TypeOfAutoRebarObject.Rebar
                strObject = "Rebars"
            Case Utility.TypeOfAutoRebarObject.Mark
                strObject = "Marks"
            Case Utility.TypeOfAutoRebarObject.MarkCall
                strObject = "Calls"
            Case Else
                strObject = ""
        End Select

        ' Alert and StopIt show the same text, and UnavailableCommand ignores strObject; an
        ' unlisted AlertType returns early and leaves the label's design-time text.
        Select Case AlertType
            Case Version.AlertType.Alert
                LabelWarning.Text = _
        "This Trial has no time limit but allows for a limited number of " & strObject & " to be drawn in the same document. Once you reach that limit, you can delete them to continue to use the trial."
            Case Version.AlertType.StopIt
                LabelWarning.Text = _
        "This Trial has no time limit but allows for a limited number of " & strObject & " to be drawn in the same document. Once you reach that limit, you can delete them to continue to use the trial."
            Case Version.AlertType.UnavailableCommand
                LabelWarning.Text = _
        "This command is not available in Trial mode."
            Case Else
                Return
        End Select
    End Sub

    Private Sub LinkLabelUpgrade_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabelUpgrade.LinkClicked
        ' The address is passed to the system's default handler, and the dialog closes right
        ' after.
        System.Diagnostics.Process.Start("https://apps.autodesk.com/ACD/en/Detail/Index?id=3694790012131586411&appLang=en&os=Win32_64")
        Me.Close()
    End Sub
End Class
