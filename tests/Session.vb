''' <summary>
''' Runs a script through the stand-in host (stubs/acad) in a fresh application domain, so that each
''' test starts a new AutoCAD session (a new drawing, no overrules registered), and returns what the
''' host printed: the prompts, the messages and, at the end, the drawing. The host loads the plug-in and
''' this assembly, so the commands of TestCommands run beside the plug-in's.
''' </summary>
Public Class Session
    Inherits MarshalByRefObject

    Public Function Run(script As String) As String
        Dim output As New IO.StringWriter()
        Console.SetIn(New IO.StringReader(script))
        Console.SetOut(output)
        acad.Host.Main({GetType(zalranex.AutoRebar.Initialization).Assembly.Location, GetType(Session).Assembly.Location})
        Return output.ToString()
    End Function

    Public Shared Function Script(ParamArray lines As String()) As String
        Dim domain = AppDomain.CreateDomain("AutoCAD", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            Dim session = CType(domain.CreateInstanceAndUnwrap(GetType(Session).Assembly.FullName, GetType(Session).FullName), Session)
            Return session.Run(String.Join(vbLf, lines) & vbLf)
        Finally
            AppDomain.Unload(domain)
        End Try
    End Function
End Class

''' <summary>
''' The base of the test classes whose scripts change the settings in the settings dialog: OK writes
''' the options file and the Store's file beside it, that every later session reads, so each test
''' puts them back as it found them.
''' </summary>
Public MustInherit Class SettingsRestored
    Implements IDisposable

    Private ReadOnly _paths As String() = {Files.OptionsFullPathFileName(), zalranex.AutoRebarX.Store.FullPathFileName()}
    Private ReadOnly _saved As Byte()() = _paths.Select(Function(path) If(IO.File.Exists(path), IO.File.ReadAllBytes(path), Nothing)).ToArray()

    Public Sub Dispose() Implements IDisposable.Dispose
        For i = 0 To _paths.Length - 1
            If _saved(i) Is Nothing Then IO.File.Delete(_paths(i)) Else IO.File.WriteAllBytes(_paths(i), _saved(i))
        Next
    End Sub
End Class
