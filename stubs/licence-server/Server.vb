' Stand-in for the licence server: listens on this machine and refuses every licence it is asked about.
Imports System.Net
Imports System.Text

''' <summary>
''' Answers every request (GET address?license=KEY, as LicenseOfficer asks) with the JSON that
''' LicenseManager.License reads, IsValid false. Run it as a program (mono LicenceServer.exe [ADDRESS],
''' Enter or the end of input stops it) or start it from a test with Start.
''' </summary>
Public Module Server
    ''' <summary>The default of the plug-in's setting Store.Item.LicenseServer.</summary>
    Public Const DefaultAddress As String = "http://127.0.0.1:47100/license/"

    Function Main(args As String()) As Integer
        Dim address = If(args.Length > 0, args(0), DefaultAddress)
        Dim listener = Start(address)
        Console.WriteLine("Licence server stand-in on " & address & ": every licence is refused.")
        Console.ReadLine()
        listener.Close()
        Return 0
    End Function

    ''' <summary>Starts listening on address and answers on a background thread until the listener is closed.</summary>
    Public Function Start(address As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(address)
        listener.Start()
        Dim serving As New Threading.Thread(Sub() Serve(listener)) With {.IsBackground = True}
        serving.Start()
        Return listener
    End Function

    Private Sub Serve(listener As HttpListener)
        Do
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException OrElse TypeOf ex Is InvalidOperationException
                Return
            End Try
            Dim body = Encoding.UTF8.GetBytes("{""IsValid"":false,""Message"":""License refused by the licence server stand-in.""}")
            context.Response.ContentType = "application/json"
            context.Response.ContentLength64 = body.Length
            context.Response.OutputStream.Write(body, 0, body.Length)
            context.Response.Close()
        Loop
    End Sub
End Module
