Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar
Imports SrcVersion = zalranex.AutoRebar.Version

Namespace Global.zalranex.AutoRebarX.Xdata

    ''' <summary>
    ''' A loop (a circular stirrup) is a bar: it carries the bar's xdata ("AReb.Rebar"), so marks,
    ''' schedules and the overrules find it, and its own application name "AReb.Loop", which tells
    ''' Edit what it is. The loop's xdata holds the release of AutoRebar that wrote it.
    ''' </summary>
    Public Class XdataLoopX
        Inherits XdataRebar

        Public Const XdataAppNameLoop As String = "AReb.Loop"

        ''' <summary>
        ''' Writes the bar's xdata, then marks the object as a loop, registering the name first.
        ''' </summary>
        Public Overloads Sub Write(id As ObjectId)
            MyBase.Write(id)
            WriteAppName(id, XdataAppNameLoop)
        End Sub

        ''' <summary>
        ''' Adds to the object the xdata appName with the release, leaving its other xdata alone.
        ''' </summary>
        Friend Shared Sub WriteAppName(id As ObjectId, appName As String)
            Register(id.Database, appName)
            Using t = id.Database.TransactionManager.StartTransaction
                Dim values(1) As TypedValue
                values(0) = New TypedValue(DxfCode.ExtendedDataRegAppName, appName)
                values(1) = New TypedValue(DxfCode.ExtendedDataAsciiString, SrcVersion.CurrentRelease)
                t.GetObject(id, OpenMode.ForWrite).XData = New ResultBuffer(values)
                t.Commit()
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' A spiral is a bar as a loop is: the bar's xdata and its own application name "AReb.Spiral".
    ''' </summary>
    Public Class XdataSpiralX
        Inherits XdataRebar

        Public Const XdataAppNameSpiral As String = "AReb.Spiral"

        Public Overloads Sub Write(id As ObjectId)
            MyBase.Write(id)
            XdataLoopX.WriteAppName(id, XdataAppNameSpiral)
        End Sub

    End Class

End Namespace
