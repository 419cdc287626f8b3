' Converts every AutoRebar object in the drawing into plain AutoCAD entities, after an optional
' backup save. ExplodeAllObjects finds the objects by entity type plus xdata application name and
' builds one wrapper object for each. Each wrapper then draws its plain entities given the current
' space name, and all the originals are erased in one call afterwards. Only after that does
' ExplodeBBS explode every reference of the bending schedule block into its owner and erase those
' references. Each selection pass runs in its own transaction, and the originals stay in place
' until every wrapper has drawn.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebarX

Public Class CommandExplodeAll
    Inherits zalranex.AutoRebarX.Commands.CommandX

    Protected Overrides ReadOnly Property CommandName As String
        Get
            Return "ExplodeAll"
        End Get
    End Property

    ''' <summary>
    ''' Implementation stops before touching the drawing unless Version.IsOk passes. Only then does
    ''' it run the conversion.
    ''' </summary>
    Protected Overrides Sub Implementation()

        If Not Version.IsOk(True, Utility.TypeOfAutoRebarObject.None) Then Exit Sub

        ExplodeAllObjects()

    End Sub

    ''' <summary>
    ''' The command after the licence check: asks whether to save a backup, then replaces every
    ''' AutoRebar object and the bending schedule with standard entities.
    ''' </summary>
    Public Sub ExplodeAllObjects()

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' There are three answers. Cancel leaves the drawing untouched, Yes offers a backup save
        ' first, and No goes straight to the conversion.
        Dim msg As MsgBoxResult = MsgBox("AutoRebar custom objects will be converted to AutoCAD standard objects." &
                   vbLf &
                   "This is useful to open the drawing on a computer where AutoRebar is not installed." &
                   vbLf & vbLf & "Save a backup copy of the current drawing before exploding?",
                   MsgBoxStyle.YesNoCancel,
                   "AReb.AutoRebar")

        Select Case msg

            Case MsgBoxResult.Cancel

                Exit Sub

            Case MsgBoxResult.Yes

                Dim opt1 As New PromptSaveFileOptions("Save a backup copy")
                ' doc.Name carries the drawing's name with its extension, so a drawing plan.dwg is
                ' offered as plan.dwg_DynamicBackup. The filter limits the choice to .dwg paths.
                opt1.InitialFileName = doc.Name & "_DynamicBackup"
                opt1.Filter = "AutoCAD .dwg Files|*.dwg"

                Dim r1 As PromptFileNameResult = ed.GetFileNameForSave(opt1)

                ' Only Cancel aborts here. OK saves a copy in the current DWG format, and any
                ' other status falls through to the conversion with no backup.
                Select Case r1.Status

                    Case PromptStatus.Cancel

                        Exit Sub

                    Case PromptStatus.OK

                        doc.Database.SaveAs(r1.StringResult, DwgVersion.Current)

                End Select

            Case MsgBoxResult.No
                ' continue

        End Select

        ' Get all AutoRebar objects

        Dim marks As New List(Of Mark)
        ' There is one list per AutoRebar kind. Each is filled in its selection pass below, and in
        ' the second phase each wrapper is drawn and then disposed.
        Dim rebars As New List(Of Rebar)
        Dim calls As New List(Of MarkCall)
        Dim SecBar_list As New List(Of SecBar)
        Dim SecBars_list As New List(Of SecBars)

        ' get all autorebar objects

        Dim erase_bid As New ObjectIdCollection

        ' Each filter pairs the DXF entity type with the xdata application name. Three kinds are
        ' lines, so only the application name tells Mark, MarkCall and SecBars apart. SelectAll
        ' searches the whole drawing, and the ids gathered in erase_bid are erased only after
        ' every wrapper has drawn its replacement.
        Dim tvt_line As TypedValue() = New TypedValue(1) {}
        tvt_line(0) = New TypedValue(CInt(DxfCode.Start), "LINE")
        tvt_line(1) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "AReb.Mark")
        Dim Filter_line As New SelectionFilter(tvt_line)
        Dim psr_line As PromptSelectionResult = ed.SelectAll(Filter_line)

        ' A status other than OK, as when nothing matches, skips the pass and leaves that list
        ' empty.
        If psr_line.Status = PromptStatus.OK Then

            Using tr As Transaction = doc.TransactionManager.StartTransaction

                For Each oid As ObjectId In psr_line.Value.GetObjectIds

                    ' The wrapper is built from the entity's data while the transaction is open.
                    ' The entity itself is only opened for read here and stays until the final
                    ' erase.
                    Dim RO As Line = oid.GetObject(OpenMode.ForRead)
                    marks.Add(Mark.GetMark(doc.Database, RO))
                    erase_bid.Add(RO.Id)

                Next

                tr.Commit()

            End Using

        End If

        Dim tvt_polyline As TypedValue() = New TypedValue(1) {}
        tvt_polyline(0) = New TypedValue(CInt(DxfCode.Start), "LWPOLYLINE")
        tvt_polyline(1) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "AReb.Rebar")

        Dim Filter_polyline As New SelectionFilter(tvt_polyline)
        Dim psr_polyline As PromptSelectionResult = ed.SelectAll(Filter_polyline)

        If psr_polyline.Status = PromptStatus.OK Then

            Using tr As Transaction = doc.TransactionManager.StartTransaction

                For Each oid As ObjectId In psr_polyline.Value.GetObjectIds

                    Dim RO As Polyline = oid.GetObject(OpenMode.ForRead)
                    rebars.Add(Rebar.GetRebar(doc.Database, RO))
                    erase_bid.Add(RO.Id)

                Next

                tr.Commit()

            End Using

        End If


        Dim tvt_call As TypedValue() = New TypedValue(1) {}
        tvt_call(0) = New TypedValue(CInt(DxfCode.Start), "LINE")
        tvt_call(1) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "AReb.Call")
        Dim Filter_call As New SelectionFilter(tvt_call)
        Dim psr_call As PromptSelectionResult = ed.SelectAll(Filter_call)

        If psr_call.Status = PromptStatus.OK Then

            Using tr As Transaction = doc.TransactionManager.StartTransaction

                For Each oid As ObjectId In psr_call.Value.GetObjectIds

                    Dim RO As Line = oid.GetObject(OpenMode.ForRead)
                    calls.Add(MarkCall.GetCall(doc.Database, RO))
                    erase_bid.Add(RO.Id)

                Next

                tr.Commit()

            End Using

        End If


        ' Section bars are points. GetSecBar builds them with IsOverruling False, so they draw as
        ' a circle and crosshair lines with no xdata attached.
        Dim tvt_SecBar As TypedValue() = New TypedValue(1) {}
        tvt_SecBar(0) = New TypedValue(CInt(DxfCode.Start), "POINT")
        tvt_SecBar(1) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "AReb.SecBar")
        Dim Filter_SecBar As New SelectionFilter(tvt_SecBar)
        Dim psr_SecBar As PromptSelectionResult = ed.SelectAll(Filter_SecBar)

        If psr_SecBar.Status = PromptStatus.OK Then

            Using tr As Transaction = doc.TransactionManager.StartTransaction

                For Each oid As ObjectId In psr_SecBar.Value.GetObjectIds

                    Dim pt As DBPoint = oid.GetObject(OpenMode.ForRead)
                    SecBar_list.Add(SecBar.GetSecBar(doc.Database, pt))
                    erase_bid.Add(pt.Id)

                Next

                tr.Commit()

            End Using

        End If

        Dim tvt_SecBars As TypedValue() = New TypedValue(1) {}
        tvt_SecBars(0) = New TypedValue(CInt(DxfCode.Start), "LINE")
        tvt_SecBars(1) = New TypedValue(CInt(DxfCode.ExtendedDataRegAppName), "AReb.SecBars")
        Dim Filter_SecBars As New SelectionFilter(tvt_SecBars)
        Dim psr_SecBars As PromptSelectionResult = ed.SelectAll(Filter_SecBars)

        If psr_SecBars.Status = PromptStatus.OK Then

            Using tr As Transaction = doc.TransactionManager.StartTransaction

                For Each oid As ObjectId In psr_SecBars.Value.GetObjectIds

                    Dim ln As Line = oid.GetObject(OpenMode.ForRead)
                    SecBars_list.Add(SecBars.GetSecBars(doc.Database, ln))
                    erase_bid.Add(ln.Id)

                Next

                tr.Commit()

            End Using

        End If

        ' treat all autoRebar entities

        Dim space As String = Utility.CurrentSpaceName(doc.Database)

        ' Every wrapper draws given the same current space name, whichever space its original was
        ' in. Each is disposed right after it draws.
        For Each mr As Mark In marks
            mr.DrawMe(space)
            mr.Dispose()
        Next

        For Each rb As Rebar In rebars
            rb.DrawMe(space)
            rb.Dispose()
        Next

        For Each cl As MarkCall In calls
            cl.DrawMe(space, False)
            cl.Dispose()
        Next

        For Each sb As SecBar In SecBar_list
            sb.DrawMe()
            sb.Dispose()
        Next

        For Each sbs As SecBars In SecBars_list
            sbs.DrawMe()
            sbs.Dispose()
        Next

        ' erase original autorebar entities
        Utility.EraseEntity(doc.Database, erase_bid)

        ' Treat Bill of materials

        ExplodeBBS(doc.Database, space)

    End Sub

    ''' <summary>
    ''' Bill Of material block reference is a dynamic block. Equals to a Block reference but it is not possible to Explode its content with a Break point in a AutonCAD routine.
    ''' </summary>
    ''' <param name="db"></param>
    Private Shared Sub ExplodeBBS(ByVal db As Autodesk.AutoCAD.DatabaseServices.Database,
                                  ByVal spaceName As String)

        ' This runs after the originals are erased, in its own transaction. spaceName only gates
        ' the work, because the pieces go into each reference's own owner. Every early exit
        ' commits a transaction that has changed nothing.
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction

            Dim blktbl As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)
            If Not blktbl.Has(spaceName) Then
                tr.Commit()
                Exit Sub
            End If

            ' Get BTR

            If Not blktbl.Has(Constants.BBS_BTR_Name) Then
                ' Nothing to do.
                tr.Commit()
                Exit Sub
            End If

            ' GetBlockReferenceIds(False, False) returns references nested inside other blocks as
            ' well as direct ones. That is why the owner is looked up for each reference
            ' separately.
            Dim bid As ObjectIdCollection = CType(blktbl(Constants.BBS_BTR_Name).GetObject(OpenMode.ForRead), BlockTableRecord).GetBlockReferenceIds(False, False)

            If bid.Count = 0 Then
                tr.Commit()
                Exit Sub
            End If

            For Each oid_br As ObjectId In bid

                ' Ids that are null, erased or invalid are skipped without any change.
                If oid_br.IsValid And Not oid_br.IsErased And Not oid_br.IsNull Then

                    ' Explode block

                    Dim br As BlockReference = oid_br.GetObject(OpenMode.ForWrite)
                    ' The pieces go where the reference is: its layout, or the block it is nested in.
                    Dim ownerBtr As BlockTableRecord = br.OwnerId.GetObject(OpenMode.ForWrite)
                    Dim coll As New DBObjectCollection
                    ' Explode fills coll with new entities that are not yet in the database. Each
                    ' must be appended to the owner and added to the transaction, or it is lost.
                    br.Explode(coll)

                    ' add exploded entities to database

                    For Each ent As Autodesk.AutoCAD.DatabaseServices.Entity In coll

                        ' The exploded pieces all go on the Cartiglio layer in the reference's owner,
                        ' whatever their layers were inside the block.
                        ent.LayerId = Layers.GetId(db, Layers.Key.Cartiglio)
                        ownerBtr.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)

                    Next

                    ' Erase dynamic block reference
                    br.Erase()

                End If

            Next

            ' Committing keeps the appended pieces and the erased references together. An
            ' exception before this point disposes the transaction uncommitted, so nothing from
            ' ExplodeBBS is kept.
            tr.Commit()

        End Using


    End Sub

End Class
