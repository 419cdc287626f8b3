Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' TraceConflicts: finds the marks whose number is used for different bars, the conflict the
    ''' bending schedule warns about (two marks share a number but not the pair of bars, in either
    ''' order), lists them by number and circles each one on the layer Conflicts. The circles drawn
    ''' before are removed first.
    ''' </summary>
    Public Class CommandX_TraceConflicts
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "TraceConflicts"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            CommandX_HideLinks.EraseLayer(db, Layers.Key.Conflicts)
            Dim byNumber As New SortedDictionary(Of Integer, List(Of Line))
            Dim marks As New Dictionary(Of Line, XdataMark)
            Dim res = EditorAutoRebar.SelectAllMarks(doc)
            Dim count As Integer
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                If res.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                    For Each id As ObjectId In res.Value.GetObjectIds()
                        Dim line = CType(tr.GetObject(id, OpenMode.ForRead), Line)
                        Dim xdata As New XdataMark
                        xdata.Read(line)
                        marks.Add(line, xdata)
                        If Not byNumber.ContainsKey(xdata.MarkNumber) Then byNumber.Add(xdata.MarkNumber, New List(Of Line))
                        byNumber(xdata.MarkNumber).Add(line)
                    Next
                End If
                For Each number In byNumber.Keys
                    Dim lines As List(Of Line) = byNumber(number)
                    Dim first As XdataMark = marks(lines(0))
                    If lines.All(Function(l) SameBars(marks(l), first)) Then Continue For
                    doc.Editor.WriteMessage(vbLf & "Mark " & number & " is used for different bars: " &
                        String.Join(", ", lines.Select(Function(l) l.Handle.ToString() & " (bar " & marks(l).RebarHandle1.ToString() & ")")))
                    For Each line In lines
                        Dim center As Point3d = CommandX_TraceLinks.Center(line)
                        Dim radius As Double = Math.Max(line.Length / 2, Options.Current.Mark.TextHeight_ud(Options.Current.Scale))
                        CommandX_HideLinks.AddToLayer(tr, db, New Circle(center, Vector3d.ZAxis, radius), Layers.Key.Conflicts)
                        count += 1
                    Next
                Next
                tr.Commit()
            End Using
            If count = 0 Then doc.Editor.WriteMessage(vbLf & "No conflicts of mark numbers.")
            doc.Editor.WriteMessage(vbLf)
        End Sub

        ''' <summary>
        ''' The rule of the bending schedule: the same pair of bars, in either order.
        ''' </summary>
        Private Shared Function SameBars(a As XdataMark, b As XdataMark) As Boolean
            Return a.RebarHandle1 = b.RebarHandle1 And a.RebarHandle2 = b.RebarHandle2 Or
                a.RebarHandle1 = b.RebarHandle2 And a.RebarHandle2 = b.RebarHandle1
        End Function

    End Class

    ''' <summary>
    ''' HideConflicts: removes the circles TraceConflicts drew.
    ''' </summary>
    Public Class CommandX_HideConflicts
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "HideConflicts"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            doc.Editor.WriteMessage(vbLf & CommandX_HideLinks.EraseLayer(doc.Database, Layers.Key.Conflicts) & " conflicts hidden." & vbLf)
        End Sub

    End Class

End Namespace
