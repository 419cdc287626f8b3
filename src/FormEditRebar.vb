' Edits one rebar's stored data: Read copies an XdataRebar into the controls, and Write copies the
' controls back into it. The cover value moves between model units in the data and dimension units
' on screen. On load, the diameter, cover and scale boxes and the OK button go to a DoorKeeper,
' and the cover checkbox handler is attached. Closing detaches both.
Option Explicit On

Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Forms
Imports zalranex.AutoRebarX.Xdata

Public Class FormEditRebar
	''' <summary>
	''' Validates the registered text boxes. Its events are attached on Load and detached on close.
	''' </summary>
	Private _keeper As DoorKeeper = New DoorKeeper

	''' <summary>
	''' When set, Read leaves the trim-end checkboxes' state alone and disables them, and the cover
	''' handler does not re-enable them.
	''' </summary>
	Friend Disable_TrimEnds As Boolean

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		AddHandler Me.Load, AddressOf FormEditRebar_Load
		AddHandler Me.FormClosed, AddressOf FormEditRebar_Closed
	End Sub
	Private Sub FormEditRebar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
		' Each box is registered by kind before the keeper wires its events, so each gets the
		' check for its kind.
		_keeper.BarDiameterOrSize_Boxes.Add(Me.TextBoxDiameter)
		_keeper.Real_Boxes.Add(Me.TextBox_Cover)
		_keeper.PositiveInteger_Boxes.Add(Me.TextBoxScale)
		_keeper.ButtonOk = Me.ButtonOk

		_keeper.RegisterEvents()

		RegisterEvents()

		TextBoxDiameter.Select()
		TextBoxDiameter.SelectAll()
	End Sub
	Private Sub FormEditRebar_Closed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs)
		'Hint: Call here ONLY the commands which directly deal with the GUI!

		_keeper.UnregisterEvents()

		UnregisterEvents()
	End Sub

	Public Sub Read(ByVal xd As XdataRebar)

		Me.TextBoxTypeOfSteel.Text = xd.TypeOfSteel

		DoorKeeper.Set_Diameter_Controls(Me.LabelDiameter, xd.Diameter_ud, Me.TextBoxDiameter, Me.LabelDiameterUnit)

		' Modality is stored 1-based and the combo is 0-based, so a Modality of 1 selects index 0.
		' Write adds the 1 back.
		Me.ComboBoxModality.SelectedIndex = CInt(xd.Modality) - 1

		Dim offset As Double
		' The returned flag decides whether the cover is shown at all. It ticks the checkbox and
		' enables the cover box, the concrete edge and the trim ends.
		Dim showOffset As Boolean = Tools.TryGetCover_u(xd.Offset_ud, xd.Diameter_ud, offset)
		Me.CheckBox_Cover.Checked = showOffset
		Me.TextBox_Cover.Enabled = showOffset

		Dim uCover As UnitsX.Length = Store.Get(Store.Item.Units_Length_Dimensions)
		Dim uModel As UnitsX.Length = Store.Get(Store.Item.ModelUnit)

		' The offset arrives in model units and is shown in dimension units. Write
		' converts it back the other way.
		Me.TextBox_Cover.Text = CStr(UnitsX.Convert(offset, uModel, uCover))
		Me.Label_CoverUnits.Text = UnitsX.GetShortName(uCover)

		Me.CheckBoxDrawConcreteEdge.Checked = xd.DrawConcreteEdge
		Me.CheckBoxDrawConcreteEdge.Enabled = Me.CheckBox_Cover.Checked

		If Not Disable_TrimEnds Then
			Me.CheckBoxTrimEnd1.Checked = xd.TrimEnd1
			Me.CheckBoxTrimEnd2.Checked = xd.TrimEnd2
		End If
		Dim enableTrimEnds = showOffset And Not Disable_TrimEnds
		Me.CheckBoxTrimEnd1.Enabled = enableTrimEnds
		Me.CheckBoxTrimEnd2.Enabled = enableTrimEnds

		' Runs after all the enabling above, so that when offsets are unsupported every
		' cover-related control ends up disabled.
		If Not Versioning.VersionX.CanOffset Then
			'Forces to disable _Cover, if the version is unsuitable.
			Me.CheckBox_Cover.Enabled = False
			Me.TextBox_Cover.Enabled = False
			Me.Label_CoverUnits.Enabled = False

			Me.CheckBoxDrawConcreteEdge.Enabled = False

			Me.Label1.Enabled = False
			Me.CheckBoxTrimEnd1.Enabled = False
			Me.CheckBoxTrimEnd2.Enabled = False
		End If

		Me.CheckBoxDisplayDimensions.Checked = xd.IncludeLocalDimensions
		Me.CheckBoxHide045.Checked = xd.Hide45
		Me.CheckBoxHide090.Checked = xd.Hide90
		Me.CheckBoxHide135.Checked = xd.Hide135
		Me.CheckBoxHide180.Checked = xd.Hide180

		Me.TextBoxScale.Text = xd.Scale.ToString

		Me.ComboBoxSpecialEnd1.SelectedIndex = xd.SpecialEnd1Type
		Me.ComboBoxSpecialEnd2.SelectedIndex = xd.SpecialEnd2Type

	End Sub
	''' <summary>
	''' The diameter is written first because the offset computed below reads xd.Diameter_ud.
	''' </summary>
	Friend Sub Write(ByRef xd As XdataRebar)
		xd.TypeOfSteel = Me.TextBoxTypeOfSteel.Text
		' Imperial bar sizes become millimetres and then model units. Otherwise the typed diameter
		' is converted from the rebar diameter unit.
		If Not Options.Current.Units.UseImperialBarSizes Then
			xd.Diameter_ud = Units.Convert(CDbl(Me.TextBoxDiameter.Text), Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
		Else
			'NOTE: I don't check against zero or other nonsense values, because the BarDiamOrSize_Boxes prevent to input "bad values".
			xd.Diameter_ud = Units.Convert(Units.ConvertFromImperialBarSize_mm(CDbl(Me.TextBoxDiameter.Text)), UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
		End If
		xd.Modality = Me.ComboBoxModality.SelectedIndex + 1
		' With cover unticked the offset is stored as zero. Otherwise the typed cover goes from
		' dimension units to model units, and then Tools.GetOffset_u combines it with the
		' diameter.
		If Me.CheckBox_Cover.Checked Then
			Dim uCover As UnitsX.Length = Store.Get(Store.Item.Units_Length_Dimensions)
			Dim uModel As UnitsX.Length = Store.Get(Store.Item.ModelUnit)

			Dim offset As Double = UnitsX.Convert(CDbl(Me.TextBox_Cover.Text), uCover, uModel)

			xd.Offset_ud = Tools.GetOffset_u(offset, xd.Diameter_ud)
		Else
			xd.Offset_ud = 0
		End If
		xd.DrawConcreteEdge = Me.CheckBoxDrawConcreteEdge.Checked

		' Trim ends are copied even when disabled, so the stored values are whatever the
		' checkboxes last held.
		xd.TrimEnd1 = Me.CheckBoxTrimEnd1.Checked
		xd.TrimEnd2 = Me.CheckBoxTrimEnd2.Checked

		xd.IncludeLocalDimensions = Me.CheckBoxDisplayDimensions.Checked
		xd.Hide45 = Me.CheckBoxHide045.Checked
		xd.Hide90 = Me.CheckBoxHide090.Checked
		xd.Hide135 = Me.CheckBoxHide135.Checked
		xd.Hide180 = Me.CheckBoxHide180.Checked

		' The keeper checks this box as a positive integer, but the value is stored as a Double.
		xd.Scale = CDbl(Me.TextBoxScale.Text)

		xd.SpecialEnd1Type = Me.ComboBoxSpecialEnd1.SelectedIndex
		xd.SpecialEnd2Type = Me.ComboBoxSpecialEnd2.SelectedIndex

	End Sub

	Public Sub RegisterEvents()
		AddHandler Me.CheckBox_Cover.CheckedChanged, AddressOf CheckBox_Cover_CheckedChanged
	End Sub
	Public Sub UnregisterEvents()
		RemoveHandler Me.CheckBox_Cover.CheckedChanged, AddressOf CheckBox_Cover_CheckedChanged
	End Sub

	''' <summary>
	''' Keeps the cover box, the concrete edge and the trim ends in step with the cover checkbox,
	''' and moves focus to the cover box once it is enabled.
	''' </summary>
	Private Sub CheckBox_Cover_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Cover.CheckedChanged
		Me.TextBox_Cover.Enabled = Me.CheckBox_Cover.Checked
		If (Me.TextBox_Cover.Enabled) Then
			Me.TextBox_Cover.Select()
		End If

		Me.CheckBoxDrawConcreteEdge.Enabled = Me.CheckBox_Cover.Checked

		If Not Disable_TrimEnds Then
			Me.CheckBoxTrimEnd1.Enabled = Me.CheckBox_Cover.Checked
			Me.CheckBoxTrimEnd2.Enabled = Me.CheckBox_Cover.Checked
		End If
	End Sub

	Private Sub TextBoxScale_TextChanged(sender As Object, e As EventArgs)

	End Sub
End Class
