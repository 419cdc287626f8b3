' Places a callout for a rebar mark: Run starts the command, passes the version check for callouts
' and hands over to PlaceCallout. PlaceCallout finds the mark, asks for two points and draws a
' MarkCall. The palette button reaches the command by sending Callout to the command line.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Public Class CommandCall

    Public Shared Sub Run()

        zalranex.AutoRebarX.Commands.CommandX.Start()
        If Version.IsOk(False, Utility.TypeOfAutoRebarObject.MarkCall) = False Then Exit Sub

        PlaceCallout()

    End Sub

    ''' <summary>
    ''' The command after the licence check: asks for the mark, the insertion point and the
    ''' rotation, and draws the callout.
    ''' </summary>
    Public Shared Sub PlaceCallout()

        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim isLineAlreadySet As Boolean
        Dim markObjectId As ObjectId

        ' Overruling Logic
        Dim isOverruling As Boolean = Options.Current.Rebar.IsOverruling
        ' A preselection of exactly one line carrying mark xdata is taken as the mark and skips
        ' the prompt; any other preselection, including several objects, leads to GetMark. The
        ' transaction here only reads the entity.
        Dim resultSelectImplied As PromptSelectionResult = doc.Editor.SelectImplied
        If resultSelectImplied.Status = PromptStatus.OK AndAlso resultSelectImplied.Value.Count = 1 Then
            Using t As Transaction = doc.TransactionManager.StartTransaction
                Dim ent As Entity = CType(resultSelectImplied.Value.Item(0).ObjectId.GetObject(OpenMode.ForRead), Entity)
                If TypeOf ent Is Line Then
                    If XdataMark.ContainsMarkXData(CType(ent, Line)) = True Then
                        isLineAlreadySet = True
                        markObjectId = ent.Id
                    End If
                End If
                t.Commit()
            End Using
        End If

        If Not isLineAlreadySet Then
            Dim optEnt As PromptEntityResult = EditorAutoRebar.GetMark()
            If optEnt.Status <> PromptStatus.OK Then Exit Sub
            markObjectId = optEnt.ObjectId
        End If

        ' Cancel or None at either point prompt ends the command with nothing drawn.
        Dim optPoint1 As PromptPointResult = EditorAutoRebar.GetInsertionPoint(False)
        Select Case optPoint1.Status
            Case PromptStatus.Cancel, PromptStatus.None
                Exit Sub
            Case PromptStatus.OK
                Dim point1Dcs As Point3d = optPoint1.Value
                ' The point as entered is kept as the base for the rotation prompt, while the
                ' callout receives both points passed through Utility.ToGlobal.
                Dim point1 As Point3d = Utility.ToGlobal(optPoint1.Value, doc)

                Dim optPoint2 As PromptPointResult = EditorAutoRebar.GetRotation(point1Dcs)
                Select Case optPoint2.Status
                    Case PromptStatus.Cancel, PromptStatus.None
                        Exit Sub
                    Case PromptStatus.OK

                        Dim point2 As Point3d = Utility.ToGlobal(optPoint2.Value, doc)

                        Dim callout As New MarkCall(doc.Database, point1, point2, markObjectId.Handle, Options.Current.Scale)
                        callout.DrawMe(isOverruling)

                        Utility.Regen(doc.Database, markObjectId)

                End Select

        End Select

    End Sub

    Friend Shared Sub Palette_ButtonCall_Click(sender As Object, e As EventArgs)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
        ' Focus moves to the drawing view first so the queued string runs there; the trailing
        ' space ends the command name as Enter would.
        doc.SendStringToExecute("Callout ", True, False, True)
    End Sub

End Class
