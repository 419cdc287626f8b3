' Runs an interactive command that draws a reinforcing bar point by point. It first fixes the
' drawing settings and the bar diameter, then asks for a first vertex. A loop driven by DaFare and
' the labels LProssimo and LProssimoNodo2 does the rest. In the first phase it asks for points
' until a Rebar exists. In the second phase it grows that same bar with nodes, arcs, bends and
' hooks, erasing and redrawing it after each step. The shared state is r, puntoPartenza and the
' steps stack of section snapshots that Undo pops. The palette handler restarts the command by
' cancelling any running prompt and sending the command name.
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.PaletteX
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebarX.Commands

Public Class CommandRebar


    ''' <summary>
    ''' The prompt the loop shows next: Vertice asks for a point for a straight stretch,
    ''' Calandratura for an arc, Piega for a bend angle and Gancio for a hook side. Keywords typed
    ''' at a prompt only change this value, and the loop reads it on its next pass.
    ''' </summary>
    Private Enum DaFare
        Vertice
        Calandratura
        Piega
        Gancio
    End Enum

    ''' <summary>
    ''' Set by offRebar: the bar is drawn offset by the concrete cover.
    ''' </summary>
    Public Property IsOffset As Boolean


    ''' <summary>
    ''' Reads every setting once, so all bars built during the command share them, including a bar
    ''' rebuilt after Undo goes back to the start. It then fixes the diameter and either hands off
    ''' to RunOffset or runs the point-by-point loop.
    ''' </summary>
    Public Sub Run()

        zalranex.AutoRebarX.Commands.CommandX.Start()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument

        Dim mod_ As Rebar.Modality = Options.Current.Rebar.Modality
        Dim includeLocalDimensions As Boolean = Options.Current.Rebar.IncludeLocalDimensions
        Dim overruling As Boolean = Options.Current.Rebar.IsOverruling
        Dim hiddata As HideData = New HideData(Options.Current.LocalDimension.Hide45, Options.Current.LocalDimension.Hide90, Options.Current.LocalDimension.Hide135)
        ' The end types are read from the store as integers and converted to the enum, and both
        ' are set on every Rebar this run creates.
        Dim startEndType As SpecialEnd.SpecialEndType = CInt(Store.Get(Store.Item.RebarSpecialEndStart))
        Dim endEndType As SpecialEnd.SpecialEndType = CInt(Store.Get(Store.Item.RebarSpecialEndEnd))

        Dim r As Rebar = Nothing
        ' The sections before each step that changed the bar, for Undo.
        Dim steps As New Stack(Of Section()())
        Dim diam As Double
        ' A null Starter or PaletteSet makes this condition Nothing, which If treats as False, so
        ' the diameter prompt is used instead.
        If PaletteStarter.Starter?.PaletteSet?.Visible Then
            Dim unitRebar = CInt(Store.Get(Store.Item.UnitRebar))
            ' With the palette showing, no prompt is shown: the stored bar size, or the stored
            ' section with its unit, is turned by BarDiameter into a diameter for the stored rebar
            ' unit.
            If CBool(Store.Get(Store.Item.BarSizeOrDiameter)) Then
                Dim bs = CInt(Store.Get(Store.Item.BarSize))
                diam = New BarDiameter(CType(bs, zalranex.AutoRebarX.BarSize)).GetDiameter(unitRebar)
            Else
                Dim unitSection = CType(Store.Get(Store.Item.UnitSection), zalranex.AutoRebarX.UnitsX.Length)
                Dim section = CDbl(Store.Get(Store.Item.Section))
                diam = New BarDiameter(section, unitSection).GetDiameter(unitRebar)
            End If
        Else
            ' chiedo il diametro
            Dim resDiam As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Rebar)
            ' Enter or Esc at the diameter prompt ends the command before anything is drawn or any
            ' Rebar exists.
            Select Case resDiam.Status
                Case PromptStatus.Cancel, PromptStatus.None
                    Exit Sub
                Case PromptStatus.OK
                    '' CONVERSIONE
                    If Not Options.Current.Units.UseImperialBarSizes Then
                        diam = Units.Convert(resDiam.Value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
                    Else
                        diam = Units.Convert(Units.ConvertFromImperialBarSize_mm(resDiam.Value), Autodesk.AutoCAD.DatabaseServices.UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
                    End If
                Case Else
                    Exit Sub
            End Select
        End If

        ' The bending radius follows from the diameter and is used only by the Piega and Gancio
        ' steps below.
        Dim radius As Double = Options.Current.Rebar.BendingRadius_ud(diam)

        ' Offset drawing takes its own path, so none of the vertex prompts below are shown in that
        ' case.
        If IsOffset Then
            RunOffset(doc, diam, overruling, mod_, includeLocalDimensions, hiddata, startEndType, endEndType)
            Exit Sub
        End If

        Dim res_vertice1 As PromptPointResult = EditorAutoRebar.GetVertice1()
        Select Case res_vertice1.Status
            Case PromptStatus.Cancel, PromptStatus.None
                Exit Sub
            Case PromptStatus.OK
                ' Points are kept in two forms: the global form feeds the Rebar inputs, while
                ' puntoPartenza stays local as the base point of the next prompt. Every later
                ' point repeats this split through ToGlobal and ToLocal.
                Dim prn1 As NodeInput = New NodeInput(Utility.ToGlobal(res_vertice1.Value, doc))

                Dim puntoPartenza As Point3d = res_vertice1.Value
                Dim created As Boolean = False
                Dim cosaFare As DaFare = DaFare.Vertice


' First phase: until a bar exists, each pass asks either for a second vertex or for an arc through
' two more points, and a keyword only switches the prompt before coming back here.
LProssimo:

                ' chiedo vertice 2
                If cosaFare = DaFare.Vertice Then
                    Dim res_vertice2 As PromptPointResult = EditorAutoRebar.GetVertice2(puntoPartenza)
                    Select Case res_vertice2.Status
                        Case PromptStatus.None
                            GoTo LFineRebar
                        Case PromptStatus.OK
                            Dim prn2 As NodeInput = New NodeInput(Utility.ToGlobal(res_vertice2.Value, doc))
                            '' in caso si ritorni indietro
                            If Not IsNothing(r) Then
                                r.Dispose()
                            End If
                            r = New Rebar(doc.Database, prn1, prn2, Rebar.DefaultDirection, diam, overruling, mod_, Options.Current.Scale, hiddata) With {
                                .IncludeLocalDimensions = includeLocalDimensions,
                                .SpecialEnd1Type = startEndType,
                                .SpecialEnd2Type = endEndType
                            }
                            ' Once drawn, created opens the second phase below, and puntoPartenza
                            ' moves to the bar's final vertex so the next prompt starts there.
                            r.DrawMe()
                            created = True
                            puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)
                        Case PromptStatus.Keyword

                            ' Any other keyword leaves cosaFare unchanged, so the same prompt
                            ' shows again on the next pass.
                            If res_vertice2.StringResult = "Arc" Then cosaFare = DaFare.Calandratura

                        ' Esc here ends the command at once, disposing any bar kept from an Undo
                        ' back to the start.
                        Case PromptStatus.Cancel

                            ' ESCO
                            If Not IsNothing(r) Then r.Dispose()
                            Exit Sub

                        Case Else
                            Exit Sub
                    End Select
                Else
                    ' In the first phase an arc needs two more points after the first vertex;
                    ' Enter at either prompt ends through LFineRebar.
                    Dim res_calandratura2di3 As PromptPointResult = EditorAutoRebar.GetCalandratura2di3(puntoPartenza)
                    Select Case res_calandratura2di3.Status
                        Case PromptStatus.None
                            GoTo LFineRebar
                        Case PromptStatus.OK
                            Dim res_calandratura3di3 As PromptPointResult = EditorAutoRebar.GetCalandratura3di3(res_calandratura2di3.Value)
                            Select Case res_calandratura3di3.Status
                                Case PromptStatus.None
                                    GoTo LFineRebar
                                Case PromptStatus.OK

                                    ' costruisco le mie impostazioni
                                    Dim inputNodo As TwoNodesCurvedSectionInput = New TwoNodesCurvedSectionInput(
                                Utility.ToGlobal(res_calandratura2di3.Value, doc),
                                Utility.ToGlobal(res_calandratura3di3.Value, doc))

                                    ' in caso si ritorni indietro
                                    If Not IsNothing(r) Then r.Dispose()

                                    ' creo l'oggetto
                                    r = New Rebar(doc.Database, prn1, inputNodo, Rebar.DefaultDirection, diam, overruling, mod_, Options.Current.Scale, hiddata) With {
                                .IncludeLocalDimensions = includeLocalDimensions,
                                .SpecialEnd1Type = startEndType,
                                .SpecialEnd2Type = endEndType
                            }

                                    r.DrawMe()
                                    created = True
                                    puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)

                                Case PromptStatus.Keyword

                                    ' Undo at the third point, like Esc there, keeps Calandratura,
                                    ' so the next pass asks again for the arc's second point.
                                    If res_calandratura3di3.StringResult = "Node" Then cosaFare = DaFare.Vertice
                                    If res_calandratura3di3.StringResult = "Undo" Then cosaFare = DaFare.Calandratura

                                Case PromptStatus.Cancel
                                    cosaFare = DaFare.Calandratura

                                Case Else
                                    Exit Sub
                            End Select

                        Case PromptStatus.Keyword

                            If res_calandratura2di3.StringResult = "Node" Then cosaFare = DaFare.Vertice

                        Case Else
                            Exit Sub
                    End Select


                End If

                '' PROSSIMO VERTICE
                If created Then

                    ' Second phase: every pass works on the same bar until Enter or Esc sets one
                    ' of the two flags below.
                    cosaFare = DaFare.Vertice

                    ' Both flags lead to LFineRebar in the same way; they only record which key
                    ' ended the command.
                    Dim fineComando As Boolean = False
                    Dim annullato As Boolean = False

' Each change to the bar follows one order. The drawn bar is erased, its sections are snapshot,
' the input is built, and the snapshot is pushed only if BuildMe returns True. Then the bar is
' redrawn and puntoPartenza moves to the new final vertex.
LProssimoNodo2:

                    If cosaFare = DaFare.Vertice Then

                        Dim res_prossimo_vertice As PromptPointResult = EditorAutoRebar.GetVerticeSuccessivo(puntoPartenza)
                        Select Case res_prossimo_vertice.Status
                            Case PromptStatus.None
                                fineComando = True
                            Case PromptStatus.Cancel
                                annullato = True
                            Case PromptStatus.OK
                                r.EraseMe()
                                Dim inputNodo As NodeInput = New NodeInput(Utility.ToGlobal(res_prossimo_vertice.Value, doc))
                                Dim before As Section()() = Sections(r)
                                ' Only a build that returns True leaves a snapshot for Undo to
                                ' pop.
                                If r.BuildMe(inputNodo) Then steps.Push(before)
                                r.DrawMe()
                                puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)

                            Case PromptStatus.Keyword

                                If res_prossimo_vertice.StringResult = "Arc" Then cosaFare = DaFare.Calandratura
                                If res_prossimo_vertice.StringResult = "Bending" Then cosaFare = DaFare.Piega
                                If res_prossimo_vertice.StringResult = "Hook" Then cosaFare = DaFare.Gancio
                                ' Undo restores the last snapshot, or with an empty stack removes
                                ' the last centre-line section. Example: after the first straight
                                ' and two successful nodes the stack holds two snapshots, so two
                                ' Undo steps give back the first straight and a third removes a
                                ' section directly.
                                If res_prossimo_vertice.StringResult = "Undo" Then

                                    r.EraseMe()
                                    If steps.Count > 0 Then Restore(r, steps.Pop()) Else r.CenterLine.RemoveLast()
                                    ' With no sections left, control returns to the first phase
                                    ' from the original first vertex, keeping r so that the next
                                    ' bar or the end of the command disposes it.
                                    If r.CenterLine.Count = 0 Then
                                        cosaFare = DaFare.Vertice
                                        puntoPartenza = res_vertice1.Value
                                        created = False
                                        GoTo LProssimo
                                    End If
                                    puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)
                                    r.DrawMe()

                                    cosaFare = DaFare.Vertice

                                End If

                            Case Else
                                Exit Sub
                        End Select

                    ElseIf cosaFare = DaFare.Calandratura Then

                        ' In this phase the arc needs only the one picked point, wrapped in
                        ' SingleNodeCurvedSectionInput. Undo at this prompt only goes back to the
                        ' vertex prompt and leaves the bar unchanged.
                        Dim res_calandratura As PromptPointResult = EditorAutoRebar.GetCalandratura(puntoPartenza)
                        Select Case res_calandratura.Status
                            Case PromptStatus.None
                                fineComando = True
                            Case PromptStatus.Cancel
                                annullato = True
                            Case PromptStatus.OK
                                ' costruisco le mie impostazioni
                                r.EraseMe()

                                Dim inputNodo As SingleNodeCurvedSectionInput = New SingleNodeCurvedSectionInput(
                                    Utility.ToGlobal(res_calandratura.Value, doc))

                                Dim before As Section()() = Sections(r)
                                If r.BuildMe(inputNodo) Then steps.Push(before)
                                r.DrawMe()
                                puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)
                                cosaFare = DaFare.Vertice

                            Case PromptStatus.Keyword

                                ' è stata data una stringa
                                If res_calandratura.StringResult = "Node" Then cosaFare = DaFare.Vertice
                                If res_calandratura.StringResult = "Bending" Then cosaFare = DaFare.Piega
                                If res_calandratura.StringResult = "Hook" Then cosaFare = DaFare.Gancio
                                If res_calandratura.StringResult = "Undo" Then cosaFare = DaFare.Vertice

                            Case Else
                                Exit Sub
                        End Select


                    ElseIf cosaFare = DaFare.Piega Then

                        ' The angle is typed in degrees and converted to radians. A value beyond
                        ' one full turn either way asks again: 400 gives about 6.98, above 2π ≈
                        ' 6.28, while -90 gives about -1.57 and is built with the bending radius.
                        Dim res_piega As PromptDoubleResult = EditorAutoRebar.GetPiega()
                        Select Case res_piega.Status
                            Case PromptStatus.OK

                                Dim rad As Double = res_piega.Value * Math.PI / 180


                                If rad < -2 * Math.PI Or rad > 2 * Math.PI Then
                                    cosaFare = DaFare.Piega
                                    GoTo LProssimoNodo2
                                End If
                                r.EraseMe()

                                ' costruisco le mie impostazioni

                                Dim inputNodo As AngleRadiusCurvedSectionInput = New AngleRadiusCurvedSectionInput(rad, radius)
                                Dim before As Section()() = Sections(r)
                                If r.BuildMe(inputNodo) Then steps.Push(before)
                                r.DrawMe()
                                puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)
                                cosaFare = DaFare.Vertice

                            Case PromptStatus.Keyword

                                ' è stata data una stringa
                                If res_piega.StringResult = "Node" Then cosaFare = DaFare.Vertice
                                If res_piega.StringResult = "Arc" Then cosaFare = DaFare.Calandratura
                                If res_piega.StringResult = "Hook" Then cosaFare = DaFare.Gancio
                                ' This Undo works as at the vertex prompt but leaves cosaFare at
                                ' Piega, so the angle prompt shows again after the redraw.
                                If res_piega.StringResult = "Undo" Then

                                    r.EraseMe()
                                    If steps.Count > 0 Then Restore(r, steps.Pop()) Else r.CenterLine.RemoveLast()
                                    If r.CenterLine.Count = 0 Then
                                        cosaFare = DaFare.Vertice
                                        puntoPartenza = res_vertice1.Value
                                        created = False
                                        GoTo LProssimo
                                    End If

                                    r.DrawMe()
                                    puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)
                                End If

                            ' Esc here only returns to the vertex prompt, whereas Esc at the
                            ' vertex, arc and hook prompts ends the command.
                            Case PromptStatus.Cancel
                                cosaFare = DaFare.Vertice

                            Case Else
                                Exit Sub
                        End Select


                    ElseIf cosaFare = DaFare.Gancio Then

                        ' A hook is a half-turn bend with the bending radius: Right gives -π and
                        ' Left +π. It is snapshot and undone like any other step, while Undo at
                        ' this prompt just goes back to the vertex prompt.
                        Dim res_gancio As PromptResult = EditorAutoRebar.GetGancio()
                        Select Case res_gancio.Status
                            Case PromptStatus.OK
                                ' è stata data una stringa
                                If res_gancio.StringResult = "Right" Or res_gancio.StringResult = "Left" Then

                                    Dim angle As Double
                                    If res_gancio.StringResult = "Right" Then angle = -Math.PI Else angle = Math.PI
                                    r.EraseMe()

                                    ' aggiungo il gancio
                                    Dim inputNodo As AngleRadiusCurvedSectionInput = New AngleRadiusCurvedSectionInput(angle, radius)
                                    Dim before As Section()() = Sections(r)
                                    If r.BuildMe(inputNodo) Then steps.Push(before)
                                    r.DrawMe()
                                    puntoPartenza = Utility.ToLocal(r.CenterLine.VerticeFinal, doc)
                                    cosaFare = DaFare.Vertice

                                ElseIf res_gancio.StringResult = "Undo" Then
                                    cosaFare = DaFare.Vertice
                                End If

                            Case PromptStatus.Cancel
                                annullato = True

                            Case Else
                                Exit Sub
                        End Select

                    End If

                    ' Every pass that did not end the command loops for the next step, with
                    ' cosaFare as set above.
                    If fineComando Or annullato Then
                        GoTo LFineRebar
                    Else
                        GoTo LProssimoNodo2
                    End If

                End If

                ' Reached only when the first phase has not yet produced a bar, so the first-phase
                ' prompts repeat.
                GoTo LProssimo

        End Select

' The Enter and Esc exits of the later prompts pass through here, and Enter at the first ones,
' which also ends a bar that Undo has taken back to its start. Every other Exit Sub returns
' before this point.
LFineRebar:
        If Not IsNothing(r) Then r.Dispose()
    End Sub


    ''' <summary>
    ''' The sections of both centre lines, taken before each step so that Undo puts the bar back as
    ''' it was: in static mode a node also trims the straight before it and adds the bend between.
    ''' </summary>
    Private Shared Function Sections(r As Rebar) As Section()()
        ' Index 0 holds the main centre line and index 1 the overruled one, and Restore relies on
        ' that order. ToArray makes new arrays, so later Add, Clear or Remove calls on the lines
        ' leave the snapshot's list of sections unchanged.
        Return {r.CenterLine.Cast(Of Section).ToArray(), r.OverruledCenterLine.Cast(Of Section).ToArray()}
    End Function

    ''' <summary>
    ''' Puts back the sections that Sections took, and the local dimensions that go with them.
    ''' </summary>
    Private Shared Sub Restore(r As Rebar, saved As Section()())
        ' Both lines are emptied and refilled in their saved order. The local dimensions are
        ' updated only afterwards, so they are computed from the restored sections.
        r.CenterLine.Clear()
        r.OverruledCenterLine.Clear()
        For Each s As Section In saved(0)
            r.CenterLine.Add(s)
        Next
        For Each s As Section In saved(1)
            r.OverruledCenterLine.Add(s)
        Next
        r.LocalDimensionList.Update()
    End Sub

    ''' <summary>
    ''' Esc is queued to cancel any prompt still running, and focus returns to the drawing. The
    ''' command name is then sent with a trailing space that enters it. The flags activate the
    ''' document, do not wrap up an inactive one, and echo the command.
    ''' </summary>
    Friend Shared Sub Palette_Button_Rebar_Click(sender As Object, e As EventArgs)

        ' ESC
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        System.Windows.Forms.SendKeys.Send("{ESC}")
        Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()

        doc.SendStringToExecute("Rebar ", True, False, True)

    End Sub


End Class
