Imports System.IO
Imports System.Net
Imports Microsoft.Win32

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' Keeps the licence key of the current user in the registry (HKEY_CURRENT_USER; Mono keeps its
    ''' registry in files) and asks the licence server, whose address is the setting
    ''' Store.Item.LicenseServer, whether a key is valid. Nothing is remembered between checks: every
    ''' check reads the registry and asks the server again.
    ''' </summary>
    Public NotInheritable Class LicenseOfficer

        Private Const RegistryKeyName As String = "Software\" & Global.zalranex.AutoRebar.Constants.AppName
        Private Const LicenseValueName As String = "License"

        ''' <summary>
        ''' The licence key stored in the registry, "" when none is stored.
        ''' </summary>
        Public Shared Property RegistryLicense As String
            Get
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(RegistryKeyName)
                    If key Is Nothing Then Return ""
                    Return CStr(key.GetValue(LicenseValueName, ""))
                End Using
            End Get
            Set(value As String)
                Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegistryKeyName)
                    key.SetValue(LicenseValueName, value)
                End Using
            End Set
        End Property

        ''' <summary>
        ''' True only when a key is stored in the registry and the licence server says it is valid.
        ''' </summary>
        Public Shared ReadOnly Property RegistryLicenseIsValid As Boolean
            Get
                Dim licenseKey As String = RegistryLicense
                If licenseKey = "" Then Return False
                Dim message As String = Nothing
                Return Validate(licenseKey, message)
            End Get
        End Property

        Public Shared ReadOnly Property ServerAddress As String
            Get
                Return CStr(Store.Get(Store.Item.LicenseServer))
            End Get
        End Property

        ''' <summary>
        ''' Asks the licence server whether a key is valid. The server answers with the JSON that
        ''' LicenseManager.License reads (IsValid, Message); message gets the server's message, or why
        ''' the server could not be asked. A server that cannot be reached, or whose answer cannot be
        ''' read, refuses.
        ''' </summary>
        Public Shared Function Validate(licenseKey As String, ByRef message As String) As Boolean
            Dim request As WebRequest = WebRequest.Create(ServerAddress & "?license=" & Uri.EscapeDataString(licenseKey))
            Try
                Using response As WebResponse = request.GetResponse(), stream As Stream = response.GetResponseStream()
                    Dim answer As New Global.zalranex.AutoRebar.LicenseManager.License(stream)
                    message = answer.ReturnedJsonData.Message
                    Return answer.ReturnedJsonData.IsValid
                End Using
            Catch ex As WebException
                message = "The license server " & ServerAddress & " could not be reached: " & ex.Message
                Return False
            End Try
        End Function

    End Class

End Namespace
