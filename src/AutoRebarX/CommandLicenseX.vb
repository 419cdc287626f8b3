Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' The arLicense command, also run by the licence check when the stored licence is not valid. It
    ''' takes a licence key at the command line (FormLicense has no field to type one in; Enter keeps
    ''' the stored key), stores it in the registry, has the licence server check it, and shows the
    ''' outcome in FormLicense.
    ''' </summary>
    Public Class CommandLicenseX

        Public Sub Run()
            Commands.CommandX.Start()
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument

            Dim licenseKey As String = LicenseOfficer.RegistryLicense
            Dim opt As New PromptStringOptions(vbLf & "Enter license key: ")
            opt.AllowSpaces = False
            If licenseKey <> "" Then
                opt.DefaultValue = licenseKey
                opt.UseDefaultValue = True
            End If
            ' Esc changes nothing: the form then tells the state of the stored licence.
            Dim res As PromptResult = doc.Editor.GetString(opt)
            If res.Status = PromptStatus.OK AndAlso res.StringResult.Trim() <> "" Then
                licenseKey = res.StringResult.Trim()
                LicenseOfficer.RegistryLicense = licenseKey
            End If

            Using dlgLicense As New FormLicense
                If licenseKey = "" Then
                    dlgLicense.TextBoxLicense.AppendText("No license is stored on this computer.")
                Else
                    dlgLicense.TextBoxLicense.AppendText("License: " & licenseKey)
                    dlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    dlgLicense.TextBoxLicense.AppendText("Checking license with " & LicenseOfficer.ServerAddress & "... ")
                    Dim message As String = Nothing
                    If LicenseOfficer.Validate(licenseKey, message) Then
                        dlgLicense.TextBoxLicense.AppendText("License OK.")
                    Else
                        dlgLicense.TextBoxLicense.AppendText("License not valid.")
                    End If
                    If Not String.IsNullOrEmpty(message) Then
                        dlgLicense.TextBoxLicense.AppendText(vbNewLine)
                        dlgLicense.TextBoxLicense.AppendText(message)
                    End If
                End If
                Application.ShowModalDialog(dlgLicense)
            End Using
        End Sub

    End Class

End Namespace
