' Registers a drawable overrule on polylines and toggles overruling, then regenerates the drawing
' so the change shows. The overrule class adds only an empty constructor to DrawableOverrule. The
' toggle flips the global Overruling flag, which also governs every other overrule this program
' registers.
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Public Class zalranex_DimensionLineOverrule
    Inherits DrawableOverrule

    Public Sub New()
    End Sub


End Class


Public Class zalranex_DimensionLineCommand
    Private mDimensionLineOverrule As zalranex_DimensionLineOverrule = Nothing

    ' The commandmethod that toggles the overrule on and off.

    <CommandMethodAttribute("DimensionLineOnOff")>
    Sub DimensionLineOnOff()

        If mDimensionLineOverrule Is Nothing Then
            mDimensionLineOverrule = New zalranex_DimensionLineOverrule()
            Overrule.AddOverrule(
                    RXObject.GetClass(GetType(Polyline)),
                    mDimensionLineOverrule, True
            )
        End If

        ' If overruling is already on, for example after KeepStraight, the first call turns it
        ' off.
        Overrule.Overruling = Not Overrule.Overruling

        ' Regen redraws the polylines so the new overruling state is visible at once.
        DocumentManager.MdiActiveDocument.Editor.Regen()

    End Sub

End Class
