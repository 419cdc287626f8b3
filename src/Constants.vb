''' <summary>
''' Shared constants: names, file and block names, numeric tolerances, and fixed material and text
''' values.
''' </summary>
Public Class Constants
   Public Const AppName As String = "AutoRebar"

   Public Const LicenseOfficerActive As Boolean = True
   Public Const LicenseManagerActive As Boolean = False

   Public Const SteelWeight_kgm3 As Double = 7850

   Public Const OptionsFileName As String = "Options"
   Public Const OptionsDirectoryName As String = "AutoRebar"

   ''' <summary>
   ''' A unitless factor, unlike the other tolerances.
   ''' </summary>
   Public Const toleranceRAL As Double = 1.1 'this is just a multiplier
   ''' <summary>
   ''' One degree in radians.
   ''' </summary>
   Public Const tolerance_rad As Double = Math.PI / 180
   Public Const tolerance_mm As Double = 1
   Public Const fontWidthFactor As Double = 0.75
   Public Const MiniatureLocalDimensionTextHeight_mm As Double = 1.5

   Public Const BBS_BTR_Name As String = "AutoRebar_BBS"

   ''' <summary>
   ''' π/1000 radians, about 0.18 degrees.
   ''' </summary>
   Public Const AngleTolerance As Double = Math.PI / 1000

   Public Const AutoRebarStoreURL As String = "https://apps.autodesk.com/ACD/en/Detail/Index?id=3694790012131586411&appLang=en&os=Win32_64"

End Class
