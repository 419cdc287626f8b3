' Stand-in host for AutoCAD: the few of AutoCAD's own commands that the scripts need, each in its plainest form.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Module Builtins
    Public ReadOnly Commands As New Dictionary(Of String, Action(Of Transaction))(StringComparer.OrdinalIgnoreCase) From {
        {"LINE", AddressOf DoLine}, {"PLINE", AddressOf DoPline}, {"DIMLINEAR", AddressOf DoDimLinear},
        {"INSERT", AddressOf DoInsert}, {"MOVE", AddressOf DoMove}, {"COPY", AddressOf DoCopy},
        {"ROTATE", AddressOf DoRotate}, {"ERASE", AddressOf DoErase}, {"LIST", AddressOf DoList}, {"SELECT", AddressOf DoSelect}}

    ''' <summary>What SELECT picked: the host makes it the pickfirst set of the next command.</summary>
    Public Gripped As ObjectId()

    ReadOnly Property Doc As Document
        Get
            Return Application.DocumentManager.MdiActiveDocument
        End Get
    End Property

    ''' <summary>Runs a builtin command in one transaction, committed at its end.</summary>
    Sub Run(name As String)
        Using tr = Doc.Database.TransactionManager.StartTransaction()
            Commands(name)(tr)
            tr.Commit()
        End Using
    End Sub

    Function GetPoint(message As String, Optional basePoint As Point3d? = Nothing, Optional allowNone As Boolean = False) As Point3d?
        Dim opts As New PromptPointOptions(message) With {.AllowNone = allowNone}
        If basePoint.HasValue Then
            opts.BasePoint = basePoint.Value
            opts.UseBasePoint = True
        End If
        Dim res = Doc.Editor.GetPoint(opts)
        Return If(res.Status = PromptStatus.OK, res.Value, New Point3d?())
    End Function

    ''' <summary>A free-text prompt: "message: answer", Nothing on Esc or the end of input.</summary>
    Function GetText(message As String) As String
        Doc.Editor.WriteMessage(message & ": ")
        Dim answer = Editor.ReadAnswer()?.Trim()
        Say(If(answer, "*Cancel*"))
        Return If(String.Equals(answer, "*Cancel*", StringComparison.OrdinalIgnoreCase), Nothing, answer)
    End Function

    Function SelectObjects() As ObjectId()
        Dim res = Doc.Editor.GetSelection(New PromptSelectionOptions(), Nothing)
        Return If(res.Status = PromptStatus.OK, res.Value.GetObjectIds(), New ObjectId() {})
    End Function

    ''' <summary>Adds to the current space, on the current layer.</summary>
    Sub Add(tr As Transaction, ent As Entity)
        Dim space = CType(tr.GetObject(Doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
        space.AppendEntity(ent)
        tr.AddNewlyCreatedDBObject(ent, True)
    End Sub

    ''' <summary>
    ''' Unlike AutoCAD's LINE, there are no Close or Undo options; each point adds a segment, and an
    ''' empty or cancelled answer ends the command.
    ''' </summary>
    Sub DoLine(tr As Transaction)
        Dim p = GetPoint("Specify first point")
        Do While p.HasValue
            Dim q = GetPoint("Specify next point", p, True)
            If q.HasValue Then Add(tr, New Line(p.Value, q.Value))
            p = q
        Loop
    End Sub

    Sub DoPline(tr As Transaction)
        Dim pts As New List(Of Point3d)
        Dim p = GetPoint("Specify start point")
        Do While p.HasValue
            pts.Add(p.Value)
            p = GetPoint("Specify next point", p, True)
        Loop
        If pts.Count < 2 Then Return
        Dim pl As New Polyline()
        For i = 0 To pts.Count - 1
            ' Z is dropped and every segment is straight with zero width; AutoCAD's PLINE also
            ' offers arc and width options.
            pl.AddVertexAt(i, New Point2d(pts(i).X, pts(i).Y), 0, 0, 0)
        Next
        Add(tr, pl)
    End Sub

    Sub DoDimLinear(tr As Transaction)
        Dim p1 = GetPoint("Specify first extension line origin")
        If Not p1.HasValue Then Return
        Dim p2 = GetPoint("Specify second extension line origin", p1)
        If Not p2.HasValue Then Return
        Dim loc = GetPoint("Specify dimension line location", p2)
        If Not loc.HasValue Then Return
        ' Horizontal unless the location lies further beside the points' box than above or below it.
        Dim a = p1.Value, b = p2.Value, l = loc.Value
        Dim outX = Math.Max(Math.Max(Math.Min(a.X, b.X) - l.X, l.X - Math.Max(a.X, b.X)), 0)
        Dim outY = Math.Max(Math.Max(Math.Min(a.Y, b.Y) - l.Y, l.Y - Math.Max(a.Y, b.Y)), 0)
        Add(tr, New RotatedDimension(If(outX > outY, Math.PI / 2, 0), a, b, l, "", ObjectId.Null))
    End Sub

    Sub DoInsert(tr As Transaction)
        Dim name = GetText("Enter block name")
        If String.IsNullOrWhiteSpace(name) Then Return
        Dim bt = CType(tr.GetObject(Doc.Database.BlockTableId, OpenMode.ForRead), BlockTable)
        Dim btrId As ObjectId
        If bt.Has(name) Then
            btrId = bt(name)
        Else
            ' Where AutoCAD's INSERT would look for a drawing file of that name, a block is made
            ' here from a unit line and one attribute definition per tag.
            Dim tags = GetText("Block not found; enter attribute tags")
            If tags Is Nothing Then Return
            Dim def As New BlockTableRecord() With {.Name = name}
            bt.UpgradeOpen()
            btrId = bt.Add(def)
            tr.AddNewlyCreatedDBObject(def, True)
            Dim parts As New List(Of Entity) From {New Line(Point3d.Origin, New Point3d(1, 0, 0))}
            For Each tag In tags.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                parts.Add(New AttributeDefinition() With {.Position = New Point3d(0, -parts.Count, 0), .Height = 0.5, .Tag = tag, .TextString = tag})
            Next
            For Each part In parts
                def.AppendEntity(part)
                tr.AddNewlyCreatedDBObject(part, True)
            Next
        End If
        Dim pt = GetPoint("Specify insertion point")
        If Not pt.HasValue Then Return
        Dim br As New BlockReference(pt.Value, btrId)
        Add(tr, br)
        For Each id As ObjectId In CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
            Dim attDef = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeDefinition)
            If attDef Is Nothing Then Continue For
            Dim att As New AttributeReference()
            ' Each attribute takes its definition's default text; AutoCAD normally prompts for the
            ' values.
            att.SetAttributeFromBlock(attDef, br.BlockTransform)
            br.AttributeCollection.AppendAttribute(att)
            tr.AddNewlyCreatedDBObject(att, True)
        Next
    End Sub

    ''' <summary>Selection, base point and second point, for MOVE and COPY; Nothing when cancelled.</summary>
    Function GetDisplacement(ByRef ids As ObjectId()) As Matrix3d?
        ids = SelectObjects()
        If ids.Length = 0 Then Return Nothing
        Dim p1 = GetPoint("Specify base point")
        If Not p1.HasValue Then Return Nothing
        Dim p2 = GetPoint("Specify second point", p1)
        If Not p2.HasValue Then Return Nothing
        Return Matrix3d.Displacement(p2.Value - p1.Value)
    End Function

    Sub DoMove(tr As Transaction)
        Dim ids As ObjectId() = Nothing
        Dim m = GetDisplacement(ids)
        If Not m.HasValue Then Return
        For Each id In ids
            CType(tr.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(m.Value)
        Next
    End Sub

    Sub DoCopy(tr As Transaction)
        Dim ids As ObjectId() = Nothing
        Dim m = GetDisplacement(ids)
        If Not m.HasValue Then Return
        Dim originals As New ObjectIdCollection()
        For Each id In ids
            originals.Add(id)
        Next
        Dim map As New IdMapping()
        ' One copy is made; AutoCAD's COPY repeats for further second points by default.
        Doc.Database.DeepCloneObjects(originals, Doc.Database.CurrentSpaceId, map, False)
        For Each id In ids
            CType(tr.GetObject(map(id).Value, OpenMode.ForWrite), Entity).TransformBy(m.Value)
        Next
    End Sub

    Sub DoRotate(tr As Transaction)
        Dim ids = SelectObjects()
        If ids.Length = 0 Then Return
        Dim center = GetPoint("Specify base point")
        If Not center.HasValue Then Return
        Dim res = Doc.Editor.GetDouble(New PromptDoubleOptions("Specify rotation angle"))
        If res.Status <> PromptStatus.OK Then Return
        ' The angle is always read as degrees about the Z axis, whatever the drawing's angle
        ' units, and AutoCAD's Copy and Reference options are absent.
        Dim m = Matrix3d.Rotation(res.Value * Math.PI / 180, Vector3d.ZAxis, center.Value)
        For Each id In ids
            CType(tr.GetObject(id, OpenMode.ForWrite), Entity).TransformBy(m)
        Next
    End Sub

    Sub DoErase(tr As Transaction)
        For Each id In SelectObjects()
            tr.GetObject(id, OpenMode.ForWrite).Erase()
        Next
    End Sub

    ''' <summary>Stands for picking objects at the Command: prompt: they stay selected for the next command.</summary>
    Sub DoSelect(tr As Transaction)
        Gripped = SelectObjects()
    End Sub

    Sub DoList(tr As Transaction)
        For Each id In SelectObjects()
            CType(tr.GetObject(id, OpenMode.ForRead), Entity).List()
        Next
    End Sub
End Module
