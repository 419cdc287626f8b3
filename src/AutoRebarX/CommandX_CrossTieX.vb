Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The Crosstie command: a tie hooked around two bars. It asks for the tie's diameter, the
    ''' diameters of the two hooked bars and their centres; the hook angles and the hook length come
    ''' from the settings. A tie that cannot be built is refused and nothing is drawn.
    ''' </summary>
    Public Class CommandX_CrossTieX
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "Crosstie"
            End Get
        End Property

        ''' <summary>
        ''' Prompts come in a fixed order: the tie's diameter, the first and second hooked
        ''' diameters, then the two centres. Any prompt that does not return OK, such as one
        ''' cancelled with Esc, ends the command before anything is built.
        ''' </summary>
        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument

            Dim resDiameter As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Crosstie)
            If resDiameter.Status <> PromptStatus.OK Then Return
            Dim resHooked1 As PromptDoubleResult = EditorAutoRebar.GetHookedDiameter_RebarUnitOrSize(1)
            If resHooked1.Status <> PromptStatus.OK Then Return
            Dim resHooked2 As PromptDoubleResult = EditorAutoRebar.GetHookedDiameter_RebarUnitOrSize(2)
            If resHooked2.Status <> PromptStatus.OK Then Return

            Dim resCenter1 As PromptPointResult = EditorAutoRebar.GetHookedBarCenter1(EditorAutoRebar.GetMyPromptPointOptions())
            If resCenter1.Status <> PromptStatus.OK Then Return
            ' The second centre's prompt is given the first centre as the user picked it. Both
            ' points are turned to world coordinates only when the tie is built.
            Dim resCenter2 As PromptPointResult = EditorAutoRebar.GetHookedBarCenter2(resCenter1.Value)
            If resCenter2.Status <> PromptStatus.OK Then Return

            ' Each diameter arrives in the rebar diameter unit or as a bar size number and becomes
            ' model units: with imperial sizes, 5 is 15.875 mm, then converted. The tie's diameter
            ' is kept because the hook length is derived from it.
            Dim diameter_ud As Double = DiameterToModelUnits(resDiameter.Value)
            ' The 45, 90 and 135 hide flags come from the local dimension settings and go to the
            ' tie together with the scale.
            Dim hideData As New HideData(Options.Current.LocalDimension.Hide45, Options.Current.LocalDimension.Hide90, Options.Current.LocalDimension.Hide135)
            Dim myCrosstie As New Crosstie(doc.Database, diameter_ud, DiameterToModelUnits(resHooked1.Value), DiameterToModelUnits(resHooked2.Value),
                                           resCenter1.Value.ToGlobal(doc), resCenter2.Value.ToGlobal(doc),
                                           Options.Current.Rebar.CrosstieHookAngle1, Options.Current.Rebar.CrosstieHookAngle2, Rebar.DefaultDirection,
                                           Options.Current.Rebar.IsOverruling, Options.Current.Rebar.Modality, Options.Current.Scale, hideData,
                                           Options.Current.Rebar.HookLength_ud(diameter_ud))

            ' Crosstie judges whether it can be built. When it cannot, the message is shown and
            ' DrawMe is never called.
            If Not myCrosstie.IsValid Then
                doc.Editor.WriteMessage(vbLf & "The crosstie cannot be built between these bars: nothing drawn.")
                Return
            End If
            myCrosstie.DrawMe()
        End Sub

    End Class

End Namespace
