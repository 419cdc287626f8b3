' Builds one rebar from outside dimensions given in drawing units: a foot slanting at 45°, a 135°
' bend, a rise, a horizontal span, a drop, a 45° bend and a second slanting foot. The constructor
' derives the straight lengths from the bending radius, and from the diameter when local
' dimensions include thickness. If any length is not positive it stops with IsValid false and no
' rebar. DrawMe, EraseMe and Dispose act only on a rebar that was built.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebarX

Public Class Chair
   Private ReadOnly mRebar As Rebar
   Private ReadOnly mIsValid As Boolean

   Public ReadOnly Property Rebar As Rebar
      Get
         Return mRebar
      End Get
   End Property

   Public ReadOnly Property IsValid As Boolean
      Get
         Return mIsValid
      End Get
   End Property

   ''' <summary>
   ''' Initializc
   ''' </summary>
   ''' <param name="bodyWidth_ud">It must be = bodyWidthInside + diameter</param>
   ''' <remarks></remarks>
   Public Sub New(ByVal database As Database, ByVal diameter_ud As Double, ByVal feetLength_ud As Double, ByVal bodyHeigth_ud As Double, ByVal bodyWidth_ud As Double, ByVal insertionPoint As Point3d, ByVal xDirection As Vector3d, ByVal isOverruling As Boolean, ByVal modality As Rebar.Modality, ByVal scale As Double, ByVal hideData As HideData, ByVal includeLocalDimensions As Boolean)
      xDirection = xDirection.GetNormal
      Dim yDirection As Vector3d = xDirection.GetPerpendicularVector

      Dim r_ud As Double = Options.Current.Rebar.BendingRadius_ud(diameter_ud)
      Dim feetR_ud As Double = r_ud
      Dim bodyR_ud As Double = r_ud

      'this holds for the outside dimension
      Dim diameterLocalDimension_ud As Double = If(Options.Current.LocalDimension.IncludeThickness, diameter_ud, 0)

      Dim feetLI_ud As Double = feetLength_ud - feetR_ud - 0.5 * diameterLocalDimension_ud
      Dim vertice0 As Point3d = insertionPoint
      ' (xDirection - yDirection)/√2 is a unit vector at 45° between +x and -y. Example with r =
      ' 20, diameter 10 and thickness included: feetLength 100 gives feetLI = 100 - 20 - 5 = 75.
      Dim vertice1 As Point3d = insertionPoint + feetLI_ud / Math.Sqrt(2) * (xDirection - yDirection)

      Dim bodyHeigthInside_ud As Double = bodyHeigth_ud - feetR_ud - diameterLocalDimension_ud
      Dim bodyWidthInside_ud As Double = bodyWidth_ud - diameterLocalDimension_ud

      ' Tangent length of a 45° bend measured on the outer face, (R + d/2)·tan(π/8). It is taken
      ' off the drop and the second foot, which both meet that bend.
      Dim deltaRToTangent = (bodyR_ud + diameterLocalDimension_ud / 2) * Math.Tan(Math.PI / 8)
      Dim bodyLI_ud As Double = bodyHeigth_ud - 0.5 * diameterLocalDimension_ud - deltaRToTangent
      Dim feetLengthInside_ud As Double = feetLength_ud - deltaRToTangent

      ' A non-positive straight part ends construction here, before any rebar exists, with
      ' mIsValid False and mRebar left Nothing.
      If feetLI_ud <= 0 Then
         mIsValid = False
         Return
      End If
      If bodyHeigthInside_ud - r_ud <= 0 Then
         mIsValid = False
         Return
      End If
      If (bodyLI_ud - r_ud) <= 0 Then
         mIsValid = False
         Return
      End If
      If (feetLengthInside_ud) <= 0 Then
         mIsValid = False
         Return
      End If

      mIsValid = True

      mRebar = New Rebar(database, New NodeInput(vertice0), New NodeInput(vertice1), xDirection, diameter_ud, isOverruling, modality, scale, hideData) With {.IncludeLocalDimensions = includeLocalDimensions}

      ' Segments are added in call order. vertice2 and vertice5 start from
      ' CenterLine.VerticeFinal, the end left by the preceding bend, so these calls must keep
      ' their order.
      mRebar.BuildMe(New AngleRadiusCurvedSectionInput(3 * Math.PI / 4, feetR_ud))

      Dim vertice2 As Point3d = mRebar.CenterLine.VerticeFinal + bodyHeigthInside_ud * yDirection
      mRebar.BuildMe(New NodeInput(vertice2))

      Dim vertice3 As Point3d = vertice2 + bodyWidthInside_ud * xDirection
      mRebar.BuildMe(New NodeInput(vertice3))

      Dim vertice4 As Point3d = vertice3 - bodyLI_ud * yDirection
      mRebar.BuildMe(New NodeInput(vertice4))

      ' Turns the downward leg into the (x - y) slant of the second foot.
      mRebar.BuildMe(New AngleRadiusCurvedSectionInput(Math.PI / 4, bodyR_ud))

      Dim vertice5 As Point3d = mRebar.CenterLine.VerticeFinal + feetLengthInside_ud / Math.Sqrt(2) * (xDirection - yDirection)
      mRebar.BuildMe(New NodeInput(vertice5))

   End Sub

   Public Sub DrawMe()

      If mRebar IsNot Nothing AndAlso IsValid Then
         mRebar.DrawMe()
      End If

   End Sub

   Public Sub EraseMe()

      If mRebar IsNot Nothing AndAlso IsValid Then
         mRebar.EraseMe()
      End If

   End Sub

   Public Sub Dispose()

      If mRebar IsNot Nothing AndAlso IsValid Then
         mRebar.Dispose()
      End If

   End Sub

   ''' <summary>
   ''' Tells the dimension prompt which of the three outside dimensions it is asking for.
   ''' </summary>
   Public Enum WhichDimension As Integer
      FeetLength = 1
      BodyHeigth = 2
      BodyWidth = 3
   End Enum

End Class
