Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar
Imports SrcVersion = zalranex.AutoRebar.Version

Namespace Global.zalranex.AutoRebarX.Xdata

    ''' <summary>
    ''' Checks for xdata under any registered application name.
    ''' </summary>
    Public NotInheritable Class XdataX

        ''' <summary>
        ''' True when the object carries xdata under regAppName, for example "AReb.Rebar" on a bar.
        ''' </summary>
        Public Shared Function HasXdataX(obj As DBObject, regAppName As String) As Boolean
            Return obj.GetXDataForApplication(regAppName) IsNot Nothing
        End Function

    End Class

    ''' <summary>
    ''' A stirrup is a bar: it carries the bar's xdata ("AReb.Rebar"), so marks, schedules and the
    ''' overrules find it, and its own application name "AReb.Stirrup", which tells Edit what it is.
    ''' The stirrup's xdata holds the release of AutoRebar that wrote it.
    ''' </summary>
    Public Class XdataStirrupX
        Inherits XdataRebar

        Public Const XdataAppNameStirrup As String = "AReb.Stirrup"

        ''' <summary>
        ''' Writes the bar's xdata, then marks the object as a stirrup, registering the name first.
        ''' </summary>
        Public Overloads Sub Write(id As ObjectId)
            MyBase.Write(id)
            WriteAppName(id, XdataAppNameStirrup)
        End Sub

        ''' <summary>
        ''' Registers appName and adds to the object its xdata, the release, leaving its other xdata alone.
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

End Namespace
