' Supplies the LIST command output for SecBars entities. List reads the entity's data into an
' XdataSecBars and converts the diameter from the model unit into the diameter display unit. It
' then reports either the spacing or the bar count, depending on the spacing mode, and writes the
' text to the active document's command line.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class SecBarsPropertiesOverrule : Inherits PropertiesOverrule
  Public Overrides Sub List(ByVal entity As Entity)
    Dim bars As New XdataSecBars
    bars.Read(entity)

    Dim msg As String = ""
    msg &= "         SecBars" + vbCrLf
    msg &= "            Handle: " + entity.Handle.ToString + vbCrLf

    msg &= "            Diameter = "
    ' Unlike the rebar listing, converted values here are printed without rounding.
    msg &= Units.Convert(bars.Diameter_ud, Options.Current.Units.ModelUnit, Options.Current.Units.RebarDiameterUnit).ToString
    msg &= Options.Current.Units.RebarDiameterUnit.ToString
    msg &= vbCrLf

    ' Only the figure that defines the layout is shown: spacing in FixedSpacing mode and bar count
    ' in FixedNumber mode, while any other mode adds no line.
    Select Case bars.Mode
      Case SecBars.SpacingMode.FixedSpacing
        msg &= "            Spacing = "
        msg &= Units.Convert(bars.Spacing_ud, Options.Current.Units.ModelUnit, Options.Current.Units.SpacingUnit).ToString
        msg &= " " + Options.Current.Units.SpacingUnit.ToString
      Case SecBars.SpacingMode.FixedNumber
        msg &= "            Number of bars = "
        msg &= bars.NumOfBars.ToString
    End Select

    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msg)
  End Sub

  Public Overrides Function GetClassID(ByVal entity As DBObject) As Guid
  End Function

End Class
