Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The editors CommandArEdit opens for the AutoRebar objects it does not edit itself, by the
    ''' application name of their xdata. Each reads the object's xdata, asks for the new values and
    ''' writes them back; the overrules then draw the object with them. A cancelled editor changes
    ''' nothing.
    ''' </summary>
    Public Class CommandX_Edit

        ''' <summary>
        ''' A section bar (a point with "AReb.SecBar"): its diameter, asked at the command line
        ''' with the stored one as the default.
        ''' </summary>
        Public Sub EditCrosshair(entId As ObjectId)
            Dim db As Database = entId.Database
            Dim x As New XdataSecBar

            Using t As Transaction = db.TransactionManager.StartTransaction()
                x.Read(CType(t.GetObject(entId, OpenMode.ForRead), DBPoint))

                Dim diameter_ud As Double
                If GetDiameter_ud(x.Diameter_ud, diameter_ud) Then
                    x.Diameter_ud = diameter_ud
                    x.Write(db, entId)
                End If

                t.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' A row of section bars (a line with "AReb.SecBars"): its diameter, then its spacing or
        ''' its number of bars, whichever the row keeps; the keyword of either prompt switches to
        ''' the other, and the row then keeps that one.
        ''' </summary>
        Public Sub EditCrosshairs(entId As ObjectId)
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = entId.Database
            Dim x As New XdataSecBars

            Using t As Transaction = db.TransactionManager.StartTransaction()
                x.Read(CType(t.GetObject(entId, OpenMode.ForRead), Line))

                Dim diameter_ud As Double
                If Not GetDiameter_ud(x.Diameter_ud, diameter_ud) Then Return
                x.Diameter_ud = diameter_ud

                Dim mode As SecBars.SpacingMode = x.Mode
                Do
                    If mode = SecBars.SpacingMode.FixedSpacing Then
                        ' A row kept by number has no spacing: the last one typed is offered.
                        Dim default_mm As Double = If(x.Spacing_ud > 0, Units.Convert(x.Spacing_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters), Last.Spacing_mm)
                        Dim spacing As PromptDoubleResult = EditorAutoRebar.GetSpacing_mm(doc, default_mm)
                        If spacing.Status = PromptStatus.Keyword Then
                            mode = SecBars.SpacingMode.FixedNumber
                            Continue Do
                        End If
                        If spacing.Status <> PromptStatus.OK Then Return
                        x.Spacing_ud = Units.Convert(spacing.Value, Options.Current.Units.SpacingUnit, Options.Current.Units.ModelUnit)
                    Else
                        Dim number As PromptIntegerResult = EditorAutoRebar.GetNumberOfBars(doc, If(x.NumOfBars > 0, x.NumOfBars, Last.NumberOfBars))
                        If number.Status = PromptStatus.Keyword Then
                            mode = SecBars.SpacingMode.FixedSpacing
                            Continue Do
                        End If
                        If number.Status <> PromptStatus.OK Then Return
                        x.NumOfBars = number.Value
                    End If
                    Exit Do
                Loop

                x.Mode = mode
                x.Write(db, entId)
                t.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' A loop carries the bar's xdata: it is edited as a bar.
        ''' </summary>
        Public Sub EditLoop(entId As ObjectId)
            CommandArEdit.EditRebarX(entId)
        End Sub

        ''' <summary>
        ''' A spiral carries the bar's xdata: it is edited as a bar.
        ''' </summary>
        Public Sub EditSpiral(entId As ObjectId)
            CommandArEdit.EditRebarX(entId)
        End Sub

        ''' <summary>
        ''' A mark (a line with "AReb.Mark") in FormEditMark. A mark linked to a dimension on OK is
        ''' added to the dimension's links, so that the mark follows when the dimension changes.
        ''' </summary>
        Public Sub EditMarkX(entId As ObjectId)
            Dim db As Database = entId.Database
            Dim x As New XdataMark

            Using t As Transaction = db.TransactionManager.StartTransaction()
                Dim markLine As Line = CType(t.GetObject(entId, OpenMode.ForRead), Line)
                x.Read(markLine)

                Using form As New FormEditMark
                    form.PresetMe(x)

                    If Application.ShowModalDialog(form) = DialogResult.OK Then
                        form.Write(x)
                        x.Write(db, entId)
                        If x.IsconnectedToDimension Then
                            Mark.TryAddLinkedHandleToDimension(db, x.DimensionHandle, markLine.Handle)
                        End If
                    End If
                End Using

                t.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' A callout (a line with "AReb.Call") in FormEditCall.
        ''' </summary>
        Public Sub EditCallX(entId As ObjectId)
            Dim db As Database = entId.Database
            Dim x As New XdataCall

            Using t As Transaction = db.TransactionManager.StartTransaction()
                x.Read(CType(t.GetObject(entId, OpenMode.ForRead), Line))

                Using form As New FormEditCall
                    form.PresetMe(x)

                    If Application.ShowModalDialog(form) = DialogResult.OK Then
                        form.Write(x)
                        x.Write(db, entId)
                    End If
                End Using

                t.Commit()
            End Using
        End Sub

        ''' <summary>
        ''' Asks for a diameter (or bar size) with current_ud as the default; False when the prompt
        ''' was cancelled. Both diameters are in model units.
        ''' </summary>
        Private Shared Function GetDiameter_ud(current_ud As Double, ByRef diameter_ud As Double) As Boolean
            Dim result As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Rebar, Units.Convert(current_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters))
            If result.Status <> PromptStatus.OK Then Return False

            ' As FormEditRebar.Write reads its diameter box.
            diameter_ud = CommandX.DiameterToModelUnits(result.Value)
            Return True
        End Function

    End Class

End Namespace
