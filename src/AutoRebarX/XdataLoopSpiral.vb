Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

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
            XdataStirrupX.WriteAppName(id, XdataAppNameLoop)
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
            XdataStirrupX.WriteAppName(id, XdataAppNameSpiral)
        End Sub

    End Class

End Namespace
