' Registers the application names under which drawing objects carry their extended data, and
' shares those names with the derived classes as constants. RegisterAutoRebarXdataAppNames must
' run on a database before any Write attaches xdata under one of these names, because the platform
' rejects xdata whose app name is not in the registered-application table. RegenXdata finds an
' object from its handle string and reassigns its xdata.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class XdataAutoRebar

    Public Const XdataAppNameAutoRebar As String = "AReb.AutoRebar"
    Public Const XdataAppNameRebar As String = "AReb.Rebar"
    Public Const XdataAppNameMark As String = "AReb.Mark"
    Public Const XdataAppNameCall As String = "AReb.Call"
    Public Const XdataAppNameDimension As String = "AReb.Dimension"
    Public Const XdataAppNameSecBar As String = "AReb.SecBar"
    Public Const XdataAppNameSecBars As String = "AReb.SecBars"


    Public Shared Sub RegisterAutoRebarXdataAppNames(database As Database)
        Register(database, XdataAppNameAutoRebar)
        Register(database, XdataAppNameRebar)
        Register(database, XdataAppNameMark)
        Register(database, XdataAppNameCall)
        Register(database, XdataAppNameDimension)
        Register(database, XdataAppNameSecBar)
        Register(database, XdataAppNameSecBars)
    End Sub


    Protected Shared Sub Register(databaseIn As Database, xdataAppName As String)
        Using t = databaseIn.TransactionManager.StartTransaction
            Dim regAppTable = CType(t.GetObject(databaseIn.RegAppTableId, OpenMode.ForRead), RegAppTable)
            ' The table is opened for read and upgraded to write only when the name is missing, so
            ' a repeat call adds no duplicate record.
            If Not regAppTable.Has(xdataAppName) Then
                regAppTable.UpgradeOpen()
                Dim regAppTableRecord As New RegAppTableRecord
                regAppTableRecord.Name = xdataAppName
                regAppTable.Add(regAppTableRecord)
                t.AddNewlyCreatedDBObject(regAppTableRecord, True)
            End If
            t.Commit()
        End Using
    End Sub


    Public Shared Sub RegenXdata(db As Database, handle As String)
        Dim objId As New ObjectId
        ' When the handle matches no object, the method does nothing.
        If db.TryGetObjectId(GetHandle(handle), objId) Then
            Using t = db.TransactionManager.StartTransaction
                Dim dbObject = objId.GetObject(OpenMode.ForWrite)
                ' Reassigning the xdata to itself leaves its values unchanged but passes them
                ' through the setter of a write-opened object.
                dbObject.XData = dbObject.XData
                t.Commit()
            End Using
        End If

    End Sub


End Class
