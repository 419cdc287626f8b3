' Implements the polRebar command, which marks a polyline as a rebar. It first picks a diameter in
' model units, taken from the stored palette settings when the palette is visible and otherwise
' from an editor prompt. It then targets a single preselected polyline that has no "AReb.Rebar"
' xdata, or else prompts for one. It registers the xdata app names, writes an XdataRebar built
' from the current options, and moves the polyline to the rebar layer. The palette button handler
' starts the same command by sending its name to the command line.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Commands
Imports zalranex.AutoRebarX.Layers
Imports zalranex.AutoRebarX.PaletteX
Imports zalranex.AutoRebarX.UnitsX
Imports zalranex.AutoRebarX.Xdata

Public Class CommandPRebar
  Inherits CommandX

#Region "'private' implementations of Properties and Methods"
#Region "Implementations of 'external' Properties and Methods"
#Region "Properties"
  '___________________________________________________________
  Protected Overrides ReadOnly Property CommandName() As String
    Get
      ' Must match the string sent by Palette_Button_PRebar_Click, which appends a space so the
      ' command runs.
      Return "polRebar"
    End Get
  End Property
  '___________________________________________________________
  Protected Overrides ReadOnly Property TargetLayerId As ObjectId?
    Get
      Return GetId(HostApplicationServices.WorkingDatabase, Key.Rebar)
    End Get
  End Property

#End Region

#Region "Methods"
  Protected Overrides Sub Implementation()
    Dim doc = Core.Application.DocumentManager.MdiActiveDocument

    Dim diameter_ud As Double

    'Get diameter
    If PaletteStarter.Starter?.PaletteSet?.Visible Then
      ' Every branch below converts the diameter into this model length unit.
      Dim lengthUnit = CType(Store.Get(Store.Item.rebarModelUnit_L), Length)

      ' The by-name flag reads the stored integer as a BarSize; otherwise a numeric size is read
      ' with its own unit.
      If CType(Store.Get(Store.Item.rebarDiaByName_B), Boolean) Then
        Dim name = CType(Store.Get(Store.Item.rebarID_BS), Integer)
        diameter_ud = New BarDiameter(CType(name, BarSize)).GetDiameter(lengthUnit)
      Else
        Dim sizeUnit = CType(Store.Get(Store.Item.rebarDiaUnit_L), Length)
        Dim size = CDbl(Store.Get(Store.Item.rebarDiaSize_d))
        diameter_ud = New BarDiameter(size, sizeUnit).GetDiameter(lengthUnit)
      End If
    Else
      Dim res = EditorAutoRebar.GetDiameter_rebarUnitOrSize(RebarType.Rebar)
      ' A cancelled prompt ends the command before anything is selected or written.
      If res.Status <> PromptStatus.OK Then Return

      ' In metric mode the value converts from the rebar diameter unit. An imperial bar size is
      ' first turned into millimeters and then into model units.
      If Options.Current.Units.UseImperialBarSizes = False Then
        diameter_ud = Units.Convert(res.Value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
      Else
        diameter_ud = Units.Convert(
          Units.ConvertFromImperialBarSize_mm(res.Value),
          UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
      End If
    End If

    'Select polyline
    Dim resS = doc.Editor.SelectImplied
    Dim writeXdata As Boolean
    Dim rebarId As ObjectId
    ' Only a preselection of exactly one object is used; any other preselection falls through to
    ' the polyline prompt.
    If resS.Status = PromptStatus.OK AndAlso resS.Value.Count = 1 Then
      Using tsx = doc.TransactionManager.StartTransaction
        Dim ent = CType(resS.Value(0).ObjectId.GetObject(OpenMode.ForRead), Entity)
        If TypeOf (ent) Is Polyline Then
          ' A polyline that already carries rebar xdata, or any non-polyline, leaves writeXdata
          ' False, so the user is prompted instead and existing data is not overwritten.
          If XdataX.HasXdataX(ent, "AReb.Rebar") Then
            writeXdata = False
          Else
            writeXdata = True
            rebarId = ent.Id
          End If
        End If
        tsx.Commit()
      End Using
    End If

    'Get polyline
    If writeXdata = False Then
      ' This prompt runs whenever the preselection gave no usable polyline.
      Dim resP = EditorAutoRebar.GetCleanPolyline()
      If resP.Status <> PromptStatus.OK Then Return
      writeXdata = True
      rebarId = resP.ObjectId
    End If

    ' Direction is the X axis rotated about Z by the UCS angle, so it follows the current UCS.
    ' Both special ends start as None.
    If writeXdata Then
      'Write xdata
      Dim xdata = New XdataRebar With {
        .Diameter_ud = diameter_ud,
        .Direction = Vector3d.XAxis.RotateBy(doc.UcsAngle(), Vector3d.ZAxis),
        .Hide45 = Options.Current.LocalDimension.Hide45,
        .Hide90 = Options.Current.LocalDimension.Hide90,
        .Hide135 = Options.Current.LocalDimension.Hide135,
        .IncludeLocalDimensions = Options.Current.Rebar.IncludeLocalDimensions,
        .Modality = Options.Current.Rebar.Modality,
        .Scale = Options.Current.Scale,
        .SpecialEnd1Type = SpecialEnd.SpecialEndType.None,
        .SpecialEnd2Type = SpecialEnd.SpecialEndType.None
      }

      '#Step 1: Register app name
      XdataAutoRebar.RegisterAutoRebarXdataAppNames(doc.Database)
      '#Step 2: Write xdata to the polyline
      xdata.Write(rebarId)

      'Move rebar to rebar layer
      Using tsx = doc.TransactionManager.StartTransaction
        ' Needs its own write transaction, opened after the xdata is written.
        CType(rebarId.GetObject(OpenMode.ForWrite), Polyline).LayerId = Layers.GetId(doc.Database, Layers.Key.Rebar)
        tsx.Commit()
      End Using
    End If
  End Sub
#End Region
#End Region
#End Region

#Region "'private' members"
#Region "Fields"
#End Region

#Region "Properties"
#End Region

#Region "Methods"
  '___________________________________________________________
  Friend Shared Sub Palette_Button_PRebar_Click(sender As Object, e As EventArgs)
    Dim doc = Core.Application.DocumentManager.MdiActiveDocument

    ' ESC cancels any running command, and focus moves to the drawing so the sent string runs
    ' there.
    SendKeys.Send("{ESC}")
    Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
    doc.SendStringToExecute("polRebar ", True, False, True)
  End Sub
#End Region
#End Region

End Class
