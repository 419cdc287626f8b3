''' <summary>
''' Builds a closed rectangular stirrup bar inside a rectangular concrete section given by two
''' opposite corners, a cover, a bar diameter and an orientation vector. The constructor first
''' normalizes its inputs. It then rotates the corners into a frame whose X axis is the orientation,
''' so the section becomes an axis-aligned box. It shrinks that box by cover plus half a diameter to
''' get the bar centre line, and picks the start corner and first-leg direction from the hook
''' position. GetRebar traces the outline with two diagonal hooks at that corner and assembles a
''' Rebar from a first straight section plus successive BuildMe nodes. IsValid is set only when a
''' Rebar was produced, and the draw and erase methods do nothing otherwise.
''' </summary>
Public Class Stirrup

#Region "Fields"

	''' <summary>
	''' True only after the constructor's GetRebar call returns a Rebar; otherwise it stays False,
	''' which turns the drawing and erasing methods into no-ops.
	''' </summary>
	Private mIsValid As Boolean
	''' <summary>
	''' Nothing whenever mIsValid is False.
	''' </summary>
	Private mRebar As Rebar
	Private mDatabase As Autodesk.AutoCAD.DatabaseServices.Database
	''' <summary>
	''' A zero diameter passed to the constructor is stored as 1.
	''' </summary>
	Private mDiameter_ud As Double
	Private mCover_ud As Double
	Private mConcreteCorner1 As Autodesk.AutoCAD.Geometry.Point3d
	Private mConcreteCorner2 As Autodesk.AutoCAD.Geometry.Point3d
	''' <summary>
	''' Stored as a unit vector, with a zero-length input replaced by the world X axis; this is also
	''' the direction handed to the Rebar.
	''' </summary>
	Private mXDirection As Autodesk.AutoCAD.Geometry.Vector3d
	Private mIsOverruling As Boolean
	Private mModality As Rebar.Modality
	Private mScale As Double
	Private mHideData As HideData
	Private mHookPosition As HookPosition
	''' <summary>
	''' Holds the hook length as passed; GetRebar adjusts only its own copy, so this value can
	''' differ from the hook actually built.
	''' </summary>
	Private mHookLength_ud As Double

#End Region

#Region "Properties"

	Public ReadOnly Property IsValid As Boolean
		Get
			Return mIsValid
		End Get
	End Property

	Public ReadOnly Property Rebar As Rebar
		Get
			Return mRebar
		End Get
	End Property

	Public ReadOnly Property Database As Autodesk.AutoCAD.DatabaseServices.Database
		Get
			Return mDatabase
		End Get
	End Property

	Public ReadOnly Property Diameter_ud As Double
		Get
			Return mDiameter_ud
		End Get
	End Property

	Public ReadOnly Property Cover_ud As Double
		Get
			Return mCover_ud
		End Get
	End Property

	Public ReadOnly Property ConcreteCorner1 As Autodesk.AutoCAD.Geometry.Point3d
		Get
			Return mConcreteCorner1
		End Get
	End Property

	Public ReadOnly Property ConcreteCorner2 As Autodesk.AutoCAD.Geometry.Point3d
		Get
			Return mConcreteCorner2
		End Get
	End Property

	Public ReadOnly Property XDirection As Autodesk.AutoCAD.Geometry.Vector3d
		Get
			Return mXDirection
		End Get
	End Property

	Public ReadOnly Property IsOverruling As Boolean
		Get
			Return mIsOverruling
		End Get
	End Property

	Public ReadOnly Property Modality As Rebar.Modality
		Get
			Return mModality
		End Get
	End Property

	Public ReadOnly Property Scale As Double
		Get
			Return mScale
		End Get
	End Property

	Public ReadOnly Property HideData As HideData
		Get
			Return mHideData
		End Get
	End Property

	Public ReadOnly Property HookPlacement As HookPosition
		Get
			Return mHookPosition
		End Get
	End Property

	Public ReadOnly Property HookLength_ud As Double
		Get
			Return mHookLength_ud
		End Get
	End Property

#End Region

#Region "Constructors"

	Public Sub New(ByVal database As Autodesk.AutoCAD.DatabaseServices.Database, ByVal diameter_ud As Double, ByVal cover_ud As Double, _
				   ByVal concreteCorner1 As Autodesk.AutoCAD.Geometry.Point3d, ByVal concreteCorner2 As Autodesk.AutoCAD.Geometry.Point3d, _
				   ByVal xDirection As Autodesk.AutoCAD.Geometry.Vector3d, ByVal isOverruling As Boolean, _
				   ByVal modality As Rebar.Modality, ByVal scale As Double, ByVal hideData As HideData, ByVal HookPosition As HookPosition, _
				   ByVal hookLength_ud As Double)
		'Imposto i valori di default ove necessario
		If diameter_ud = 0 Then diameter_ud = 1
		' A zero vector has no direction to normalize or turn perpendicular, so world X is used;
		' normalizing keeps the alignment transform below free of scaling.
		If xDirection.Length = 0 Then xDirection = Autodesk.AutoCAD.Geometry.Vector3d.XAxis
		xDirection = xDirection.GetNormal

		'Copio i valori passati come argomenti nei campi privati
		mDatabase = database
		mDiameter_ud = diameter_ud
		mCover_ud = cover_ud
		mConcreteCorner1 = concreteCorner1
		mConcreteCorner2 = concreteCorner2
		mXDirection = xDirection
		mIsOverruling = isOverruling
		mModality = modality
		mScale = scale
		mHideData = hideData
		mHookPosition = HookPosition
		mHookLength_ud = hookLength_ud

		'Identifico i valori univoci della staffa (larghezza, altezza)
		Dim yDir As Autodesk.AutoCAD.Geometry.Vector3d = xDirection.GetPerpendicularVector

		' refToCalc maps the world frame onto one whose X is xDirection, whose Y is its
		' perpendicular and whose Z is unchanged. Its inverse brings both corners into that frame,
		' so width and height become plain coordinate differences; refToCalc later carries the
		' chosen start point and direction back to world coordinates.
		Dim refToCalc As Autodesk.AutoCAD.Geometry.Matrix3d = Autodesk.AutoCAD.Geometry.Matrix3d.AlignCoordinateSystem(Autodesk.AutoCAD.Geometry.Point3d.Origin, _
																														Autodesk.AutoCAD.Geometry.Vector3d.XAxis, Autodesk.AutoCAD.Geometry.Vector3d.YAxis, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, _
																														Autodesk.AutoCAD.Geometry.Point3d.Origin, xDirection, yDir, Autodesk.AutoCAD.Geometry.Vector3d.ZAxis)
		Dim calcToRef As Autodesk.AutoCAD.Geometry.Matrix3d = refToCalc.Inverse

		Dim c1 As Autodesk.AutoCAD.Geometry.Point3d = concreteCorner1.TransformBy(calcToRef)
		Dim c2 As Autodesk.AutoCAD.Geometry.Point3d = concreteCorner2.TransformBy(calcToRef)

		' Taking min and max makes the result independent of which corner was given first.
		Dim concreteXMin As Double = Math.Min(c1.X, c2.X)
		Dim concreteYMin As Double = Math.Min(c1.Y, c2.Y)
		Dim concreteXMax As Double = Math.Max(c1.X, c2.X)
		Dim concreteYMax As Double = Math.Max(c1.Y, c2.Y)

		' Distance from a concrete face to the bar axis; for example, cover 25 and diameter 10
		' give 30.
		Dim coverToAxisSection As Double = cover_ud + 0.5 * diameter_ud

		Dim concreteWidth_ud As Double = concreteXMax - concreteXMin
		Dim concreteHeight_ud As Double = concreteYMax - concreteYMin

		Dim stirrupOriginalPt1 As Autodesk.AutoCAD.Geometry.Point3d
		Dim stirrupOriginalXDirection As Autodesk.AutoCAD.Geometry.Vector3d
		' These are centre-line sizes of the bar. Example: aligned corners (0,0) and (300,500),
		' cover 25 and diameter 10 give a width of 300 - 50 - 10 = 240 and a height of 500 - 50 -
		' 10 = 440. Check: 30 + 240 = 270 = 300 - 30.
		Dim stirrupWidth_ud As Double = (concreteWidth_ud - 2 * cover_ud - diameter_ud)
		Dim stirrupHeight_ud As Double = (concreteHeight_ud - 2 * cover_ud - diameter_ud)
		Dim stirrupOriginalWidth_ud As Double
		Dim stirrupOriginalHeight_ud As Double

		' Each case picks the bar-axis corner that holds the hooks and the direction of the first
		' leg from it. When that leg runs along Y (TopRight, BottomLeft), width and height are
		' swapped so the first leg still spans the matching side. With the example above, TopLeft
		' starts at (30, 470) and runs along +X for 240. Any other value leaves both sizes at
		' zero, which GetRebar rejects for a positive bending radius.
		Select Case HookPosition
			Case HookPosition.TopLeft
				stirrupOriginalPt1 = New Autodesk.AutoCAD.Geometry.Point3d(concreteXMin + coverToAxisSection, concreteYMax - coverToAxisSection, 0)
				stirrupOriginalXDirection = Autodesk.AutoCAD.Geometry.Vector3d.XAxis
				stirrupOriginalWidth_ud = stirrupWidth_ud
				stirrupOriginalHeight_ud = stirrupHeight_ud
			Case HookPosition.TopRight
				stirrupOriginalPt1 = New Autodesk.AutoCAD.Geometry.Point3d(concreteXMax - coverToAxisSection, concreteYMax - coverToAxisSection, 0)
				stirrupOriginalXDirection = -Autodesk.AutoCAD.Geometry.Vector3d.YAxis
				stirrupOriginalWidth_ud = stirrupHeight_ud
				stirrupOriginalHeight_ud = stirrupWidth_ud
			Case HookPosition.BottomLeft
				stirrupOriginalPt1 = New Autodesk.AutoCAD.Geometry.Point3d(concreteXMin + coverToAxisSection, concreteYMin + coverToAxisSection, 0)
				stirrupOriginalXDirection = Autodesk.AutoCAD.Geometry.Vector3d.YAxis
				stirrupOriginalWidth_ud = stirrupHeight_ud
				stirrupOriginalHeight_ud = stirrupWidth_ud
			Case HookPosition.BottomRight
				stirrupOriginalPt1 = New Autodesk.AutoCAD.Geometry.Point3d(concreteXMax - coverToAxisSection, concreteYMin + coverToAxisSection, 0)
				stirrupOriginalXDirection = -Autodesk.AutoCAD.Geometry.Vector3d.XAxis
				stirrupOriginalWidth_ud = stirrupWidth_ud
				stirrupOriginalHeight_ud = stirrupHeight_ud
		End Select

		' Start point and run direction were computed in the aligned frame and are returned to
		' world coordinates before the outline is built.
		Dim stirrupPt1 As Autodesk.AutoCAD.Geometry.Point3d = stirrupOriginalPt1.TransformBy(refToCalc)
		Dim stirrupXDirection As Autodesk.AutoCAD.Geometry.Vector3d = stirrupOriginalXDirection.TransformBy(refToCalc)

		mRebar = GetRebar(stirrupPt1, stirrupXDirection, _
					stirrupOriginalWidth_ud, stirrupOriginalHeight_ud, hookLength_ud)

		If mRebar IsNot Nothing Then mIsValid = True

	End Sub

#End Region

#Region "Methods"

	''' <summary>
	''' Drawing and erasing are forwarded to the Rebar only when the stirrup is valid; on an invalid
	''' stirrup these calls silently do nothing.
	''' </summary>
	Public Sub DrawMe(ByVal blockTableRecordName As String)

		If IsValid Then Rebar.DrawMe(blockTableRecordName)

	End Sub

	Public Sub DrawMe()

		If IsValid Then Rebar.DrawMe()

	End Sub

	Public Sub EraseMe()

		If IsValid Then Rebar.EraseMe()

	End Sub

	''' <summary>
	''' Traces the outline from stirrupOrigin: along the reference axis for the width, then along
	''' the negative perpendicular for the height, back across, and up the far side. Two hooks at
	''' the start corner are bent along a 45-degree diagonal. Returns Nothing when the bending
	''' radius is zero or a side is too short for it.
	''' </summary>
	Private Function GetRebar(ByVal stirrupOrigin As Autodesk.AutoCAD.Geometry.Point3d, ByVal stirrupReferenceXAxis As Autodesk.AutoCAD.Geometry.Vector3d, _
					  ByVal stirrupWidth_ud As Double, ByVal stirrupHeight_ud As Double, ByVal stirrupHookLength_ud As Double) As Rebar
		'Calcolo il raggio di curvatura della staffa
		Dim bendingRadius_ud As Double = Options.Current.Rebar.BendingRadius_ud(Diameter_ud)

		' Each side must be longer than two bending radii; for example, r = 20 needs a width and
		' height above 40.
		If bendingRadius_ud = 0 Or stirrupWidth_ud <= 2 * bendingRadius_ud Or stirrupHeight_ud <= 2 * bendingRadius_ud Then Return Nothing

		' Signs are dropped only after the size check, so a negative hook length is treated as its
		' magnitude.
		stirrupWidth_ud = Math.Abs(stirrupWidth_ud)
		stirrupHeight_ud = Math.Abs(stirrupHeight_ud)
		stirrupHookLength_ud = Math.Abs(stirrupHookLength_ud)
		bendingRadius_ud = Math.Abs(bendingRadius_ud)

		' Example: with r = 20, a hook of 15 becomes 40, while a hook of 30 stays 30, because only
		' lengths below r are replaced.
		If stirrupHookLength_ud < bendingRadius_ud Then stirrupHookLength_ud = 2 * bendingRadius_ud

		' Same zero-vector fallback as the constructor; the normalized axis keeps the width and
		' height offsets below in true units.
		If stirrupReferenceXAxis.Length = 0 Then stirrupReferenceXAxis = Autodesk.AutoCAD.Geometry.Vector3d.XAxis
		stirrupReferenceXAxis = stirrupReferenceXAxis.GetNormal

		'Definisco i parametri restanti usati da più sezioni.
		Dim calcXDir As Autodesk.AutoCAD.Geometry.Vector3d = stirrupReferenceXAxis
		Dim calcYDir As Autodesk.AutoCAD.Geometry.Vector3d = calcXDir.GetPerpendicularVector
		' Gives a unit diagonal between calcXDir and -calcYDir when both are unit and
		' perpendicular, pointing into the outline. The first vertex is the start corner moved r
		' along both. The two hook ends lie r to either side of the diagonal and (hook - r)
		' further along it. Lines from each hook end parallel to the diagonal meet the top side
		' and the left side, which marks where each hook leaves the perimeter.
		Dim calcDiagonalDir As Autodesk.AutoCAD.Geometry.Vector3d = 1 / Math.Sqrt(2) * (calcXDir - calcYDir)

		'Definisco i punti che formano la sagoma della staffa.

		'1 - Vertice superiore sinistro della staffa (0)
		Dim calcUpperLeftVertexPt1 As Autodesk.AutoCAD.Geometry.Point3d = stirrupOrigin + bendingRadius_ud * (calcXDir - calcYDir)

		'2 - Punto 1 dell'arco interno in alto a sinistra.
		Dim calcArcInnerUpperLeftPt1 As Autodesk.AutoCAD.Geometry.Point3d = calcUpperLeftVertexPt1 - bendingRadius_ud * calcDiagonalDir.GetPerpendicularVector + (stirrupHookLength_ud - bendingRadius_ud) * calcDiagonalDir

		'3 - Punto 2 dell'arco interno in alto a sinistra.
		Dim calcArcInnerUpperLeftPt2 As Autodesk.AutoCAD.Geometry.Point3d = calcUpperLeftVertexPt1 + bendingRadius_ud * calcDiagonalDir.GetPerpendicularVector + (stirrupHookLength_ud - bendingRadius_ud) * calcDiagonalDir

		'4 - Retta passante per P2 e avente versore diagonale uscente
		Dim calcArcInnerUpperLeftDir1Line As Autodesk.AutoCAD.Geometry.Line2d = New Autodesk.AutoCAD.Geometry.Line2d(Utility.To2d(calcArcInnerUpperLeftPt1), Utility.To2d(calcDiagonalDir))

		'5 - Retta passante per P0 e avente versore XDirection
		Dim calcUpperLeftVertexDir1Line As Autodesk.AutoCAD.Geometry.Line2d = New Autodesk.AutoCAD.Geometry.Line2d(Utility.To2d(stirrupOrigin), Utility.To2d(calcXDir))

		'6 - Punto di intersezione delle rette (4) e (5)
		Dim calcUpperLeftVertexPt2 As Autodesk.AutoCAD.Geometry.Point3d = Utility.To3d(calcArcInnerUpperLeftDir1Line.IntersectWith(calcUpperLeftVertexDir1Line)(0))

		'7 - Vertice superiore destro della staffa (1)
		Dim calcUpperRightVertexPt As Autodesk.AutoCAD.Geometry.Point3d = stirrupOrigin + stirrupWidth_ud * calcXDir

		'8 - Vertice inferiore destro della staffa (2)
		Dim calcBottomRightVertexPt As Autodesk.AutoCAD.Geometry.Point3d = calcUpperRightVertexPt + stirrupHeight_ud * -calcYDir

		'9 - Vertice inferiore sinistro della staffa (3)
		Dim calcBottomLeftVertexPt As Autodesk.AutoCAD.Geometry.Point3d = calcBottomRightVertexPt + stirrupWidth_ud * -calcXDir

		'10 - Retta passante per P4-P5 (dalle prossime 2 sezioni) e avente versore diagonale uscente
		Dim calcArcOuterUpperLeftDir1Line As Autodesk.AutoCAD.Geometry.Line2d = New Autodesk.AutoCAD.Geometry.Line2d(Utility.To2d(calcArcInnerUpperLeftPt2), Utility.To2d(calcDiagonalDir))

		'11 - Retta passante per P0 e avente versore YDirection
		Dim calcUpperLeftBottomRightDiagonalLine As Autodesk.AutoCAD.Geometry.Line2d = New Autodesk.AutoCAD.Geometry.Line2d(Utility.To2d(stirrupOrigin), Utility.To2d(calcYDir))

		'12 - Punto di intersezione delle rette (10) e (11)
		Dim calcUpperLeftVertexPt3 As Autodesk.AutoCAD.Geometry.Point3d = Utility.To3d(calcUpperLeftBottomRightDiagonalLine.IntersectWith(calcArcOuterUpperLeftDir1Line)(0))

		' The first straight section runs from one hook end to where its diagonal meets the top
		' side. The Rebar receives the constructor's normalized XDirection, not the local run
		' axis, and takes IncludeLocalDimensions from the current options.
		Dim calcRebar As New Rebar(Database, New StraightSection(calcArcInnerUpperLeftPt1, calcUpperLeftVertexPt2), XDirection, Diameter_ud, IsOverruling, Modality, Scale, Me.HideData) With {.IncludeLocalDimensions = Options.Current.Rebar.IncludeLocalDimensions}
		' The nodes follow the perimeter in order: the other three corners, then the point where
		' the second hook line meets the left side, then the second hook end inside the corner.
		calcRebar.BuildMe(New NodeInput(calcUpperRightVertexPt))
		calcRebar.BuildMe(New NodeInput(calcBottomRightVertexPt))
		calcRebar.BuildMe(New NodeInput(calcBottomLeftVertexPt))
		calcRebar.BuildMe(New NodeInput(calcUpperLeftVertexPt3))
		calcRebar.BuildMe(New NodeInput(calcArcInnerUpperLeftPt2))

		Return calcRebar

	End Function

#End Region

#Region "Enums"

	''' <summary>
	''' Names the section corner that holds the two hooks, read in the frame aligned with
	''' xDirection.
	''' </summary>
	Public Enum HookPosition
		TopLeft
		TopRight
		BottomLeft
		BottomRight
	End Enum

#End Region

End Class
