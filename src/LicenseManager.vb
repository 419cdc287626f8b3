Imports Autodesk.AutoCAD.ApplicationServices
Imports System.Net
Imports System.Runtime.Serialization.Json
Imports System.IO

''' <summary>
''' Holds the add-in's license state in shared fields. LicenseOk and CurrentLicense stay at their
''' defaults until one of the Check methods runs and sets them.
''' </summary>
Public Class LicenseManager
    ''' <summary>
    ''' Shared with the nested License and RESTCall classes, which store exception text here.
    ''' CheckWithLicenseManager clears it before the request. It reads it afterwards to tell an
    ''' answer from the service apart from a failed call or a failed parse.
    ''' </summary>
    Private Shared ErrorMessage As String
    Private Shared mLicenseOk As Boolean
    Public Shared Readonly Property LicenseOk As Boolean
        Get
            Return mLicenseOk
        End Get
    End Property
    Private Shared mCurrentLicense As License
    Public Shared Readonly Property CurrentLicense As License
        Get
            Return mCurrentLicense
        End Get
    End Property

    ''' <summary>
    ''' CheckWithLicenseManager treats an empty string here as not signed in.
    ''' </summary>
    Public Shared Readonly Property OnlineUserId As String
        Get
            Return Application.TryGetSystemVariable("ONLINEUSERID").ToString
        End Get
    End Property

    ''' <summary>
    ''' Delegates only to the registry-based check. The online check in CheckWithLicenseManager is
    ''' not reached from here.
    ''' </summary>
    Public Shared Sub CheckLicense()
        CheckWithLicenseOfficer()
    End Sub

    Public Shared Sub CheckWithLicenseOfficer()
        ' When the registry license is not valid, the license command runs. The registry is then
        ' read again, so LicenseOk reflects whatever that command left behind.
        If Not zalranex.AutoRebarX.LicenseOfficer.RegistryLicenseIsValid Then
            Dim cmd As New zalranex.AutoRebarX.CommandLicenseX
            cmd.Run()
            mLicenseOk = zalranex.AutoRebarX.LicenseOfficer.RegistryLicenseIsValid
        Else
            mLicenseOk = True
        End If

    End Sub


    Public Shared Sub CheckWithLicenseManager()
        ErrorMessage = ""
        ' With no user ID, no request is made. The user gets a modal explanation, and the license
        ' state is cleared.
        If OnlineUserId = "" Then
            Dim msgError As New FormLicense
            msgError.TextBoxLicense.AppendText("Please sign-in to A360 using your Autodesk Account.")
            msgError.TextBoxLicense.AppendText(vbNewLine)
            msgError.TextBoxLicense.AppendText(vbNewLine)
            msgError.TextBoxLicense.AppendText("User ID and Password must be the same previously used to buy one or more AutoRebar licenses from the Autodesk App Store.")
            Application.ShowModalDialog(msgError)
            mLicenseOk = False
            mCurrentLicense = Nothing
            Exit Sub
        End If

        ' The online request is skipped when an earlier check already set LicenseOk.
        If Not LicenseOk Then
            Using DlgLicense As New FormLicense
                ' The dialog is shown modeless so progress text can be appended and refreshed
                ' while the blocking request runs. The Using block disposes the dialog on every
                ' path.
                Application.ShowModelessDialog(DlgLicense)
                DlgLicense.TextBoxLicense.AppendText("Checking license online... ")
                DlgLicense.Refresh()
                Dim reqst As New RESTCall(OnlineUserId)
                Dim resp As Stream = reqst.MakeCall()
                ' A failed call passes Nothing here, and License then keeps a default JsonData
                ' whose IsValid is False. That means network failures also reach the Else branch.
                Dim x As New License(resp)
                mCurrentLicense = x
                If x.ReturnedJsonData.IsValid Then
                    DlgLicense.TextBoxLicense.AppendText("License OK.")
                    DlgLicense.Refresh() : System.Threading.Thread.Sleep(1000)
                    mLicenseOk = True
                    DlgLicense.Close()
                Else
                    DlgLicense.TextBoxLicense.AppendText("License not valid.")
                    ' An empty ErrorMessage means the service answered but did not report the
                    ' license as valid, so LicenseOk becomes False. Otherwise the request or the
                    ' parse threw, and LicenseOk is set to True.
                    If ErrorMessage = "" Then
                        DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                        DlgLicense.TextBoxLicense.AppendText("Please sign-in to A360 with the same UserID and Password that you used to buy one or more AutoRebar licenses from the Autodesk App Store.")
                        mLicenseOk = False
                    Else
                        DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                        DlgLicense.TextBoxLicense.AppendText("ErrorMessage: " & ErrorMessage)
                        DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                        DlgLicense.TextBoxLicense.AppendText("Please check your Internet connection.")
                        mLicenseOk = True
                    End If
                    ' Appends diagnostics: the request URL and each field of the JSON reply. Any
                    ' missing string field is shown as "Nothing".
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText("REST call: ")
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText(reqst.RequestURL)
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText("Json response: ")
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText("UserId=")
                    If x.ReturnedJsonData.UserId Is Nothing Then
                        DlgLicense.TextBoxLicense.AppendText("Nothing")
                    Else
                        DlgLicense.TextBoxLicense.AppendText(x.ReturnedJsonData.UserId)
                    End If
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText("AppId=")
                    If x.ReturnedJsonData.AppId Is Nothing Then
                        DlgLicense.TextBoxLicense.AppendText("Nothing")
                    Else
                        DlgLicense.TextBoxLicense.AppendText(x.ReturnedJsonData.AppId)
                    End If
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText("IsValid=")
                    DlgLicense.TextBoxLicense.AppendText(x.ReturnedJsonData.IsValid.ToString)
                    DlgLicense.TextBoxLicense.AppendText(vbNewLine)
                    DlgLicense.TextBoxLicense.AppendText("Message=")
                    If x.ReturnedJsonData.Message Is Nothing Then
                        DlgLicense.TextBoxLicense.AppendText("Nothing")
                    Else
                        DlgLicense.TextBoxLicense.AppendText(x.ReturnedJsonData.Message)

                    End If

                End If
            End Using
        End If

    End Sub

    ''' <summary>
    ''' The shape read by DataContractJsonSerializer: property names must match the keys of the JSON
    ''' reply. Any key that is absent leaves the default value, for example IsValid False.
    ''' </summary>
    Public Class JsonData
        Public Property UserId As String
        Public Property AppId As String
        Public Property IsValid As Boolean
        Public Property Message As String
    End Class

    Public Class License
        Private ReadOnly mJsonData As JsonData
        Public ReadOnly Property ReturnedJsonData As JsonData
            Get
                Return mJsonData
            End Get
        End Property
        Sub New(ByVal responseStream As Stream)

            ' Starts from a default JsonData, so ReturnedJsonData is not Nothing when the stream
            ' is Nothing or when ReadObject throws.
            If mJsonData Is Nothing Then mJsonData = New JsonData
            If Not responseStream Is Nothing Then ' OK or Not Online
                Dim obj As New DataContractJsonSerializer(mJsonData.GetType)

                Try
                    mJsonData = CType(obj.ReadObject(responseStream), JsonData)
                Catch ex As Exception
                    ' On a parse failure, the default JsonData is kept and the exception text goes
                    ' to the outer shared ErrorMessage.
                    ErrorMessage = ex.Message
                End Try
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Builds the entitlement query from the signed-in user ID and a fixed app ID, and fetches it
    ''' with one web request.
    ''' </summary>
    Public Class RESTCall
        Private Const BaseURL As String = "https://apps.autodesk.com"
        Private Const EndPoint As String = "webservices/checkentitlement"
        Private ReadOnly mUserId As String
        Private Const appId As String = "appstore.exchange.autodesk.com:autorebarfull"
        Public ReadOnly Property UserId() As String
            Get
                Return mUserId
            End Get
        End Property
        Public ReadOnly Property RequestURL() As String
            Get
                Return BaseURL & "/" & EndPoint &
        "?userid=" & UserId &
        "&appid=" & appId
            End Get
        End Property

        Sub New(ByVal onlineUserId As String)
            Me.mUserId = onlineUserId
        End Sub

        Public Function MakeCall() As Stream
            Dim req As WebRequest = WebRequest.Create(RequestURL)
            Dim resp As Stream
            Try
                ' Any exception from GetResponse, including an HTTP error status raised as
                ' WebException, is stored in ErrorMessage, and Nothing is returned in place of a
                ' stream.
                resp = req.GetResponse.GetResponseStream()
            Catch ex As Exception
                ErrorMessage = ex.Message
                resp = Nothing
            End Try

            Return resp
        End Function
    End Class

End Class
