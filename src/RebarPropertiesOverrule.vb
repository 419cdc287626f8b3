' Supplies the LIST command output for polylines that carry rebar data. List gets a Rebar for the
' polyline from the active document's database. It converts the diameter, cross section, length
' and mass from the model unit into the display units and digits set in Options.Current. It also
' keeps modality and the local-dimensions flag as text, disposes the Rebar, and then writes one
' block to the command line.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class RebarPropertiesOverrule : Inherits PropertiesOverrule

  Public Overrides Sub List(ByVal entity As Entity)
    ' The overrule is meant only for Polyline entities; this implicit narrowing cast throws for
    ' any other entity type.
    Dim poly As Polyline = entity
    Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
    Dim bar As Rebar = Rebar.GetRebar(doc.Database, poly)

    ' Each value is converted from the model unit into its display unit before rounding, so the
    ' digit count applies to the displayed magnitude.
    Dim DiameterValue = Math.Round(Units.Convert(bar.Diameter_ud, Options.Current.Units.ModelUnit, Options.Current.Units.RebarDiameterUnit), Options.Current.Digits.RebarDiameterDigits).ToString
    Dim DiameterUnit = Units.ShortName(Options.Current.Units.RebarDiameterUnit)
    Dim Area = Math.Round(bar(Options.Current.Units.ModelUnit, Options.Current.Units.RebarDiameterUnit), Options.Current.Digits.RebarDiameterDigits).ToString
    Dim AreaUnit = Units.ShortName(Options.Current.Units.RebarDiameterUnit) + "2"
    Dim LengthValue = Math.Round(Units.Convert(bar.Length_ud, Options.Current.Units.ModelUnit, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
    Dim LengthUnit = Units.ShortName(Options.Current.Units.RebarTotalLengthUnit)
    Dim MassValue = Math.Round(bar.Mass(Options.Current.Units.ModelUnit, Options.Current.Units.UnitOfMass), Options.Current.Digits.SingleRebarMassDigits).ToString
    Dim MassUnit = Units.ShortName(Options.Current.Units.UnitOfMass)
    Dim Modality = bar.CurrentModality.ToString
    Dim IncludeLocalDimensions = bar.IncludeLocalDimensions.ToString
    ' All needed values are already copied into strings, so the Rebar can be released before the
    ' message is assembled.
    bar.Dispose()

    Dim msg As String = "               REBAR:" + vbLf +
          "                   Handle: " + poly.Handle.ToString + vbLf +
          "                   Diameter: " + DiameterValue + " " + DiameterUnit + vbLf +
          "                   Cross section: " + Area + " " + AreaUnit + vbLf +
          "                   Length: " + LengthValue + " " + LengthUnit + vbLf +
          "                   Mass: " + MassValue + " " + MassUnit + vbLf +
          "                   Modality: " + Modality + vbLf +
          "                   Include local dimensions: " + IncludeLocalDimensions

    doc.Editor.WriteMessage(msg)

  End Sub

  Public Overrides Function GetClassID(ByVal entity As DBObject) As Guid
  End Function

End Class
