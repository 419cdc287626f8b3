' Declares the controls and state of a Windows Forms options dialog: labelled combo boxes for
' units of mass, rebar total length, rebar diameter, local dimensions, layout and model, a scale
' list with add, delete and set-current buttons, a BBSFormatter and a DictionaryControl. Alongside
' these it holds per-instance font and unit fields, two registration flags, and Shared fields
' whose values outlive any single form instance.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebarX.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormOptions
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents, so any method whose Handles clause names one of these controls is
    ''' hooked up when the field is assigned and unhooked when it is reassigned.
    ''' </summary>
    Friend WithEvents ComboBoxUnitsOfMass As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxRebarTotalLengthUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxRebarDiameterUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxLocalDimensionUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxlayoutUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxModelUnits As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox19 As System.Windows.Forms.GroupBox
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents ButtonScaleSetCurrent As System.Windows.Forms.Button
    Friend WithEvents ButtonScaleDelete As System.Windows.Forms.Button
    Friend WithEvents ButtonScaleAdd As System.Windows.Forms.Button
    Friend WithEvents ListBoxScaleList As System.Windows.Forms.ListBox
    Friend WithEvents BbsFormatter1 As zalranex.AutoRebarX.Controls.BBSFormatter
    Friend WithEvents DictionaryControl1 As zalranex.AutoRebarX.Controls.DictionaryControl

    ''' <summary>
    ''' Shared, so this value and mLastCustomScaleTextBoxText persist across every FormOptions
    ''' instance in the same AppDomain, unlike the instance fields around them.
    ''' </summary>
    Private Shared _lastTab As Integer
    Private _updateFont As Boolean
    Private mFontTypeFace As String
    Private mFontBold As Boolean
    Private mfontItalic As Boolean
    Private mOldLayoutUnit As UnitsValue
    Private mPresetEnded As Boolean
    Private Shared mLastCustomScaleTextBoxText As String

    ''' <summary>
    ''' Declared without WithEvents, so events from these two controls can be handled only through
    ''' AddHandler, not Handles clauses.
    ''' </summary>
    Friend ScaleListControl As zalranex.AutoRebarX.Controls.ScaleListControls
    Friend LayersControl As zalranex.AutoRebarX.Controls.LayersDataGridControl
    Private _keeper As DoorKeeper
    Private _mainEventsAreregistered As Boolean
    Private _unitEventsAreRegistered As Boolean
    ''' <summary>
    ''' Public field, so any code holding a reference to the form can read or set it directly.
    ''' </summary>
    Public UnitsChanged As Boolean
End Class
