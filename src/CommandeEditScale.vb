' Sets a new scale on AutoRebar objects: Implementation settles the selection, asks for the scale
' and passes both to ChangeScale, which rewrites the scale stored in each object's xdata.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Internal
Imports zalranex.AutoRebarX

Public Class CommandeEditScale
    Inherits AutoRebarX.Commands.CommandX
    Protected Overrides ReadOnly Property CommandName() As String
        Get
            Return "EditScale"
        End Get
    End Property

    Protected Overrides Sub Implementation()

        Dim mydoc As Document = Core.Application.DocumentManager.MdiActiveDocument

        Dim result As PromptSelectionResult = mydoc.Editor.SelectImplied
        Dim needToAskTheUserAgain As Boolean

        ' A preselection is kept only when Utility.ContainsAutoRebarEntities accepts it;
        ' otherwise, or when there is none, the user selects again. Objects in a kept preselection
        ' that carry no AutoRebar xdata are passed over by ChangeScale.
        If result.Status <> PromptStatus.OK Then
            needToAskTheUserAgain = True
        Else
            If Not Utility.ContainsAutoRebarEntities(mydoc.Database, result.Value.GetObjectIds) Then
                needToAskTheUserAgain = True
            Else
                needToAskTheUserAgain = False
            End If
        End If

        If needToAskTheUserAgain Then result = EditorAutoRebar.SelectAutoRebarEntities(mydoc)
        If result.Status <> PromptStatus.OK Then Exit Sub

        Dim result2 As PromptDoubleResult = EditorAutoRebar.GetScale(mydoc)
        If result2.Status <> PromptStatus.OK Then Exit Sub

        ChangeScale(mydoc.Database, result.Value.GetObjectIds, result2.Value)

    End Sub

    ''' <summary>
    ''' Opens each object for reading in one transaction. A polyline with rebar xdata, or a line
    ''' with mark or callout xdata, has its xdata read, its Scale replaced and the xdata written
    ''' back by id; any other entity is left unchanged. Mark data is tested before callout data, so
    ''' a line is handled as one or the other, never both. Nothing is committed unless the loop
    ''' finishes.
    ''' </summary>
    Private Shared Sub ChangeScale(ByVal db As Database, ByRef objIds As ObjectId(), scale As Double)
        Using t As Transaction = db.TransactionManager.StartTransaction
            For Each objId As ObjectId In objIds
                Dim ent As Entity = CType(objId.GetObject(OpenMode.ForRead), Entity)
                If TypeOf ent Is Polyline Then
                    Dim rebar As Polyline = CType(ent, Polyline)
                    If XdataRebar.ContainsRebarXData(rebar) Then
                        Dim xdata As New XdataRebar
                        xdata.Read(rebar)
                        xdata.Scale = scale
                        xdata.Write(db, rebar.Id)
                    End If
                ElseIf TypeOf ent Is Line Then
                    Dim lineEnt As Line = CType(ent, Line)
                    If XdataMark.ContainsMarkXData(lineEnt) Then
                        Dim xdata As New XdataMark
                        xdata.Read(lineEnt)
                        xdata.Scale = scale
                        xdata.Write(db, lineEnt.Id)
                    ElseIf XdataCall.ContainsCalloutData(lineEnt) Then
                        Dim xdata As New XdataCall
                        xdata.Read(lineEnt)
                        xdata.Scale = scale
                        xdata.Write(db, lineEnt.Id)
                    End If
                End If
            Next
            t.Commit()
        End Using
    End Sub

End Class
