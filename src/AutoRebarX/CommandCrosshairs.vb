Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The Crosshair command: one bar cut in section, from its diameter and its centre. Overruled,
    ''' it is a point carrying the section bar's xdata; otherwise its circle and the crosshair the
    ''' settings choose.
    ''' </summary>
    Public Class CommandCrosshairs
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "Crosshair"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument

            Dim resDiameter As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Rebar)
            If resDiameter.Status <> PromptStatus.OK Then Return
            Dim resPoint As PromptPointResult = EditorAutoRebar.GetInsertionPoint(False)
            If resPoint.Status <> PromptStatus.OK Then Return

            Dim bar As New SecBar(doc.Database, resPoint.Value.ToGlobal(doc), Rebar.DefaultDirection,
                                  DiameterToModelUnits(resDiameter.Value), Options.Current.Rebar.IsOverruling)
            bar.DrawMe()
        End Sub

    End Class

End Namespace
