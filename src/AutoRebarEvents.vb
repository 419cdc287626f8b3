Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
''' <summary>
''' Watches each hooked document's database for changes and, when a command ends, refreshes
''' AutoRebar objects linked to the changed objects through their XData. Level 1 ids are objects
''' changed during the command. Level 2 ids are objects reached through a rebar or dimension link.
''' </summary>
Public Class AutoRebarEvents
    Private ReadOnly m_modifiedIdsLevel1 As ObjectIdCollection
    Private ReadOnly m_modifiedIdsLevel2 As ObjectIdCollection

    '' Defines the delegate used in the ObjectModifiedLevel2 event handler.
    ' ObjectId: id of the modified object.
    Private Delegate Sub ObjectModifiedLevel2EventHandler(id As ObjectId)

    '' Event for a modified object that initiates the update of any AutoRebar
    '' object linked to it.
    Private Event ObjectModifiedLevel2 As ObjectModifiedLevel2EventHandler

    ''' <summary>
    ''' Shares the caller's level 2 collection. The level 1 collection stays Nothing and no handlers
    ''' are attached.
    ''' </summary>
    Sub New(modifiedIdsLevel2 As ObjectIdCollection)
        m_modifiedIdsLevel2 = modifiedIdsLevel2
    End Sub

    ''' <summary>
    ''' Handlers are attached only if RealTimeUpdates is on when this runs; turning the option on
    ''' later attaches nothing.
    ''' </summary>
    Friend Sub New()
        m_modifiedIdsLevel1 = New ObjectIdCollection()
        m_modifiedIdsLevel2 = New ObjectIdCollection()

        'Only do this if RealTimeUpdates is true
        If Options.Current.Performance.RealTimeUpdates Then
            '' Attach Handlers
            AddEventHandlers()

        End If

    End Sub


    Private Sub AddEventHandlers()
        ' Gets the AutoCAD document manager and Active document.
        Dim doc As Document

        '' Connects to any new document to add event handlers to it.
        AddHandler DocumentManager.DocumentCreated, AddressOf OnDocumentCreated
        ' Only the document active now and documents created later are hooked. Other documents
        ' already open are not.
        doc = DocumentManager.MdiActiveDocument
        AddHandler doc.CommandEnded, AddressOf OnCommandEnded
        AddHandler doc.Database.ObjectModified, AddressOf OnObjectModifiedLevel1
        AddHandler Me.ObjectModifiedLevel2, AddressOf OnObjectModifiedLevel2

    End Sub

    '' Handles the Document Created 

    Private Sub OnDocumentCreated(sender As Object, e As DocumentCollectionEventArgs)
        '' Connects to any new document to add event handlers to it.
        Dim doc As Document = e.Document
        AddHandler doc.CommandEnded, AddressOf OnCommandEnded
        AddHandler doc.Database.ObjectModified, AddressOf OnObjectModifiedLevel1
        ' Each new document adds another subscription to the level 2 event, so one raise can call
        ' the handler several times. The Contains check in the handler keeps each id queued once.
        AddHandler Me.ObjectModifiedLevel2, AddressOf OnObjectModifiedLevel2

    End Sub

    '' Handles the OnCommandEnded

    Private Sub OnCommandEnded(sender As Object, e As CommandEventArgs)
        '   Update dependent on level 1 objectmodified events
        '   -------------------------------------------------

        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim id As ObjectId
        ' The level 1 pass must run first: updating a linked rebar or dimension raises the level 2
        ' event, which fills the queue drained below in the same command end.
        For Each id In m_modifiedIdsLevel1
            UpdateLinkedHandles(db, id)
        Next
        ' Cleared after the pass so the next command starts with an empty queue.
        Call m_modifiedIdsLevel1.Clear()

        '         Update dependent on level 2 objectmodified events
        '         -------------------------------------------------

        For Each idLevel2 As ObjectId In m_modifiedIdsLevel2
            UpdateLinkedHandles(db, idLevel2)
        Next
        ' Ids raised during the level 1 pass are handled above before this clear, so none carry
        ' over to the next command.
        Call m_modifiedIdsLevel2.Clear()

    End Sub

    '' Handles Object Modified Level 1

    Private Sub OnObjectModifiedLevel1(sender As Object, e As ObjectEventArgs)
        Dim id As ObjectId = e.DBObject.Id
        ' Matched by exact runtime class name against the six types below; any other class is
        ' ignored.
        Dim className As String = id.ObjectClass.Name

        Dim pline As String = RXObject.GetClass(GetType(Polyline)).Name
        Dim lin As String = RXObject.GetClass(GetType(Line)).Name
        Dim pnt As String = RXObject.GetClass(GetType(DBPoint)).Name
        Dim aligDim As String = RXObject.GetClass(GetType(AlignedDimension)).Name
        Dim rotateddim As String = RXObject.GetClass(GetType(RotatedDimension)).Name
        Dim arcdim As String = RXObject.GetClass(GetType(ArcDimension)).Name
        If (className = pline Or
            className = lin Or
            className = pnt Or
            className = aligDim Or
            className = rotateddim Or
            className = arcdim) _
        AndAlso Not m_modifiedIdsLevel1.Contains(id) Then
            'Update autorebar objects on the Level1 event
            m_modifiedIdsLevel1.Add(id)
        End If
    End Sub

    '' Handles Object Modified Level 2

    Private Sub OnObjectModifiedLevel2(id As ObjectId)
        '' Update autorebar objects on the Level2 event
        If Not m_modifiedIdsLevel2.Contains(id) Then
            m_modifiedIdsLevel2.Add(id)
        End If

    End Sub

    '' Updates objects that have XData attached to them that may
    '' possibly be linked to an object that has changed.

    Private Sub UpdateLinkedHandles(db As Database, id As ObjectId)
        ' Ids erased or invalid by the time the command ends are skipped.
        If Not id.IsNull AndAlso Not id.IsErased AndAlso id.IsValid Then
            ' Committed, so that the refreshes made inside it are kept.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim dbObj As DBObject = id.GetObject(OpenMode.ForRead)
                ' Only a polyline with rebar XData, a line with mark XData, or a dimension with
                ' dimension XData leads to an update.
                If TypeOf dbObj Is Polyline Then
                    Dim pl As Polyline = DirectCast(dbObj, Polyline)
                    If XdataRebar.ContainsRebarXData(pl) Then _
                    Call UpdateObjectsLinkedToRebar(db, pl)
                ElseIf TypeOf dbObj Is Line Then
                    Dim ln As Line = DirectCast(dbObj, Line)
                    If XdataMark.ContainsMarkXData(ln) Then
                        Call UpdateObjectsLinkedToMark(db, ln)

                    ElseIf XdataCall.ContainsCalloutData(ln) Then
                        'REMARK had no update procedures for Call
                    End If
                ElseIf TypeOf dbObj Is Dimension Then
                    Dim Dimension As Dimension = DirectCast(dbObj, Dimension)
                    If XdataDimension.ContainsDimensionXData(Dimension) Then _
                    Call UpdateObjectsLinkedToDimension(db, Dimension)
                End If
                tr.Commit()
            End Using

        End If
    End Sub

    '' Updates links to rebars

    Private Sub UpdateObjectsLinkedToRebar(db As Database, pl As Polyline)
        '         This will update mark linked to rebar

        Dim xRebar As New XdataRebar
        xRebar.Read(pl)
        Dim h As Handle
        For Each h In xRebar.LinkedHandles
            Utility.TryRegen(db, h)
            'fire the level 2 event so the linked object is updated as well
            Dim id As ObjectId
            ' Handles that do not resolve in this database raise no level 2 event.
            If db.TryGetObjectId(h, id) Then
                RaiseEvent ObjectModifiedLevel2(id)
            End If
        Next
    End Sub

    '' Updates links to marks

    Private Sub UpdateObjectsLinkedToMark(db As Database, lin As Line)
        Dim xdatamark As New XdataMark
        xdatamark.Read(lin)
        Dim h As Handle
        ' Marks raise no level 2 event, so the chain stops at objects linked to a mark.
        For Each h In xdatamark.LinkedHandles
            Utility.TryRegen(db, h)
        Next
    End Sub

    '' Updates links to dimensions

    Private Sub UpdateObjectsLinkedToDimension(db As Database, dimen As Dimension)
        Dim xdatadimen As New XdataDimension
        xdatadimen.Read(dimen)
        Dim h As Handle

        For Each h In xdatadimen.LinkedHandles
            Utility.TryRegen(db, h)
            'fire the level 2 event so the linked object is updated as well
            Dim id As ObjectId
            If db.TryGetObjectId(h, id) Then
                RaiseEvent ObjectModifiedLevel2(id)
            End If
        Next
    End Sub
End Class
