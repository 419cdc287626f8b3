Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' TraceLinks: shows the links the AutoRebar objects of the current space hold in their xdata,
    ''' each as a line between the centres of the two objects, on the layer Links: a bar to its
    ''' marks, a mark to its bars, its dimension and its callouts, a dimension to its marks, a
    ''' callout to its mark. A link held by both objects is drawn once; one to an object that is
    ''' gone is left out. The lines drawn before are removed first.
    ''' </summary>
    Public Class CommandX_TraceLinks
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "TraceLinks"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            CommandX_HideLinks.EraseLayer(db, Layers.Key.Links)
            Dim traced As New HashSet(Of String)
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each id As ObjectId In CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                    Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If ent Is Nothing Then Continue For
                    For Each linked As Handle In GetLinks(ent)
                        Dim linkedId As ObjectId
                        If Not db.TryGetObjectId(linked, linkedId) OrElse linkedId.IsErased Then Continue For
                        ' One line per pair, whichever of the two holds the link.
                        Dim pair As String = If(ent.Handle.Value < linked.Value, ent.Handle.ToString() & " " & linked.ToString(), linked.ToString() & " " & ent.Handle.ToString())
                        If ent.Handle = linked OrElse Not traced.Add(pair) Then Continue For
                        Dim other = CType(tr.GetObject(linkedId, OpenMode.ForRead), Entity)
                        CommandX_HideLinks.AddToLayer(tr, db, New Line(Center(ent), Center(other)), Layers.Key.Links)
                    Next
                Next
                tr.Commit()
            End Using
            doc.Editor.WriteMessage(vbLf & traced.Count & " links traced." & vbLf)
        End Sub

        ''' <summary>
        ''' The handles an object's AutoRebar xdata links it to.
        ''' </summary>
        Private Shared Function GetLinks(ent As Entity) As List(Of Handle)
            Dim links As New List(Of Handle)
            If TypeOf ent Is Polyline AndAlso XdataRebar.ContainsRebarXData(CType(ent, Polyline)) Then
                Dim xdata As New XdataRebar
                xdata.Read(CType(ent, Polyline))
                links.AddRange(xdata.LinkedHandles)
            ElseIf TypeOf ent Is Line AndAlso XdataMark.ContainsMarkXData(CType(ent, Line)) Then
                Dim xdata As New XdataMark
                xdata.Read(CType(ent, Line))
                links.Add(xdata.RebarHandle1)
                If xdata.IsVariable Then links.Add(xdata.RebarHandle2)
                If xdata.IsconnectedToDimension Then links.Add(xdata.DimensionHandle)
                links.AddRange(xdata.LinkedHandles)
            ElseIf TypeOf ent Is Line AndAlso XdataCall.ContainsCalloutData(CType(ent, Line)) Then
                Dim xdata As New XdataCall
                xdata.Read(CType(ent, Line))
                links.Add(xdata.MarkHandle)
            ElseIf TypeOf ent Is Dimension AndAlso XdataDimension.ContainsDimensionXData(CType(ent, Dimension)) Then
                Dim xdata As New XdataDimension
                xdata.Read(CType(ent, Dimension))
                links.AddRange(xdata.LinkedHandles)
            End If
            Return links
        End Function

        ''' <summary>
        ''' The centre of the object's extents.
        ''' </summary>
        Friend Shared Function Center(ent As Entity) As Point3d
            Dim box As Extents3d = ent.GeometricExtents
            Return box.MinPoint + 0.5 * box.MinPoint.GetVectorTo(box.MaxPoint)
        End Function

    End Class

    ''' <summary>
    ''' HideLinks: removes the lines TraceLinks drew.
    ''' </summary>
    Public Class CommandX_HideLinks
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "HideLinks"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            doc.Editor.WriteMessage(vbLf & EraseLayer(doc.Database, Layers.Key.Links) & " links hidden." & vbLf)
        End Sub

        ''' <summary>
        ''' Erases what the current space holds on the layer of layerKey; returns how many.
        ''' </summary>
        Friend Shared Function EraseLayer(db As Database, layerKey As Layers.Key) As Integer
            Dim layerId As ObjectId = Layers.GetId(db, layerKey)
            Dim count As Integer
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each id As ObjectId In CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                    If id.IsErased Then Continue For
                    Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If ent Is Nothing OrElse ent.LayerId <> layerId Then Continue For
                    ent.UpgradeOpen()
                    ent.Erase()
                    count += 1
                Next
                tr.Commit()
            End Using
            Return count
        End Function

        ''' <summary>
        ''' Adds ent to the current space, on the layer of layerKey.
        ''' </summary>
        Friend Shared Sub AddToLayer(tr As Transaction, db As Database, ent As Entity, layerKey As Layers.Key)
            ent.LayerId = Layers.GetId(db, layerKey)
            Dim space = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            space.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
        End Sub

    End Class

End Namespace
