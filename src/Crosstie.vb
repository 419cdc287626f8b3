' Builds one crosstie bar that wraps two hooked bars at the given centers and turns it into a
' Rebar. The constructor checks its inputs and derives a straight main leg, offset one bending
' radius from the line between the two centers. It then adds a hook at each end, shaped by
' HookAngle, and passes the nodes to the Rebar from one tail end to the other. If any check fails,
' the object stays invalid with no Rebar, and DrawMe draws nothing.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Public Class Crosstie

    ''' <summary>
    ''' Set to True only at the end of a constructor run that passes every check; each early exit
    ''' leaves it False and mRebar Nothing.
    ''' </summary>
    Private mIsvalid As Boolean
    Private mRebar As Rebar

    Public Enum HookAngle As Integer
        deg90 = 0
        deg120 = 1
        deg135 = 2
        deg180 = 3
    End Enum

    ''' <summary>
    ''' Maps the enum to degrees and then to radians, so deg135 gives 135 * pi / 180, about 2.356. A
    ''' value outside the four members matches no Case, leaves Angle_deg at 0 and returns 0.
    ''' </summary>
    Public Function GetAngle_rad(ByVal hookAngle As HookAngle) As Double
        Dim Angle_deg As Double
        Select Case hookAngle
            Case Crosstie.HookAngle.deg90
                Angle_deg = 90
            Case Crosstie.HookAngle.deg120
                Angle_deg = 120
            Case Crosstie.HookAngle.deg135
                Angle_deg = 135
            Case Crosstie.HookAngle.deg180
                Angle_deg = 180
        End Select

        Return (Math.PI / 180) * Angle_deg
    End Function

    Protected Friend ReadOnly Property IsValid As Boolean
        Get
            Return mIsvalid
        End Get
    End Property

    Public ReadOnly Property Rebar As Rebar
        Get
            Return mRebar
        End Get
    End Property

    ''' <summary>
    ''' All _ud lengths share one unit. The hooked diameters may be 0, but the tie diameter and
    ''' scale must be positive, and the two centers must differ or vector0 has no direction.
    ''' </summary>
    Protected Friend Sub New(ByVal database As Database, ByVal diameter_ud As Double, ByVal hookedDiameter1_ud As Double, _
    ByVal hookedDiameter2_ud As Double, _
    ByVal centerOfHookedBar1 As Point3d, ByVal centerOfHookedBar2 As Point3d, ByVal hookAngle1 As HookAngle, ByVal hookAngle2 As HookAngle, ByVal xDirection As Vector3d, _
    ByVal isOverruling As Boolean, ByVal modality As Rebar.Modality, ByVal scale As Double, ByVal hideData As HideData, _
    ByVal hookLength_ud As Double)

        If diameter_ud <= 0 Then
            mIsvalid = False
            Exit Sub
        End If
        If hookedDiameter1_ud < 0 Then
            mIsvalid = False
            Exit Sub
        End If
        If hookedDiameter2_ud < 0 Then
            mIsvalid = False
            Exit Sub
        End If
        If scale <= 0 Then
            mIsvalid = False
            Exit Sub
        End If
        If centerOfHookedBar1.Equals(centerOfHookedBar2) Then
            mIsvalid = False
            Exit Sub
        End If

        'with ud
        Dim vector0 = centerOfHookedBar1.GetVectorTo(centerOfHookedBar2)
        Dim vector1 = vector0.GetNormal
        Dim vector2 = vector1.GetPerpendicularVector

        ' Centerline span of the tie from the far side of bar 1 to the far side of bar 2. For
        ' example, centers 300 apart with hooked diameters 20 and tie diameter 10 give 300 + 10 +
        ' 10 + 10 = 330.
        Dim length_ud As Double = vector0.Length + 0.5 * hookedDiameter1_ud + 0.5 * hookedDiameter2_ud + diameter_ud
        Dim radius_ud As Double = Options.Current.Rebar.BendingRadius_ud(diameter_ud)
        ' The main leg is length_ud - 2 * radius_ud long, so this keeps it positive; with radius
        ' 20, the 330 example leaves 290.
        If length_ud <= 2 * radius_ud Then
            mIsvalid = False
            Exit Sub
        End If

        If hookLength_ud <= radius_ud Then
            mIsvalid = False
            Exit Sub
        End If

        ' One radius inside the point where the tie meets the outer side of bar 1; in the example,
        ' -10 - 5 + 20 gives +5 along vector1.
        Dim startPt As Point3d = centerOfHookedBar1 + vector1 * (-0.5 * hookedDiameter1_ud - 0.5 * diameter_ud + radius_ud)

        Dim angle01_rad = GetAngle_rad(hookAngle1)
        Dim angle02_rad = GetAngle_rad(hookAngle2)
        ' For deg180 the rotation is zero and vector03 equals -vector1, so the first hook tail
        ' runs parallel to vector1.
        Dim vector03 = -(vector1.RotateBy(-(Math.PI - angle01_rad), Vector3d.ZAxis))
        Dim vector04 = vector03.GetPerpendicularVector
        Dim pt02_01 As Point3d = startPt + vector04 * radius_ud
        Dim pt02_02 As Point3d = pt02_01 - vector03 * (hookLength_ud - radius_ud)
        ' The main leg runs from pt03_01 to pt03_02, one radius sideways from startPt and one
        ' radius short of each wrap end.
        Dim pt03_01 As Point3d = startPt + vector2 * radius_ud
        Dim pt03_02 As Point3d = pt03_01 + (length_ud - 2 * radius_ud) * vector1

        Dim pt02_03 As Point3d
        ' For an angled hook, the tail line and the main leg line are intersected to get the
        ' corner node; deg180 skips this because the two lines are parallel.
        If hookAngle1 <> HookAngle.deg180 Then
            Dim ln02 = New Line2d(To2d(pt02_02), To2d(pt02_01))
            Dim ln03 = New Line2d(To2d(pt03_01), To2d(pt03_02))
            pt02_03 = To3d(ln02.IntersectWith(ln03)(0))
        End If

        Dim vector05 = vector1.RotateBy(-angle02_rad, Vector3d.ZAxis)
        Dim vector06 = vector05.GetPerpendicularVector


        ' Mirrors hook 1 on the bar 2 side: one radius back from the outer side of bar 2, then one
        ' radius along vector06.
        Dim pt04_01 = centerOfHookedBar2 + (0.5 * hookedDiameter2_ud + 0.5 * diameter_ud - radius_ud) * vector1 + radius_ud * vector06
        Dim pt04_02 = pt04_01 + (hookLength_ud - radius_ud) * vector05


        Dim pt04_03 As Point3d
        If hookAngle2 <> HookAngle.deg180 Then
            Dim ln03 = New Line2d(To2d(pt03_01), To2d(pt03_02))
            Dim ln07 = New Line2d(To2d(pt04_01), To2d(pt04_02))
            pt04_03 = To3d(ln03.IntersectWith(ln07)(0))
        End If

        Dim tieRebar As Rebar
        ' A deg180 end is built from its tail nodes plus a SingleNodeCurvedSectionInput at the leg
        ' end; an angled end uses the single corner node.
        If hookAngle1 = HookAngle.deg180 Then
            tieRebar = New Rebar(database, New NodeInput(pt02_02), New NodeInput(pt02_01), Rebar.DefaultDirection, diameter_ud, isOverruling, modality, scale, _
                              hideData, SpecialEnd.SpecialEndType.None, SpecialEnd.SpecialEndType.None)
            tieRebar.BuildMe(New SingleNodeCurvedSectionInput(pt03_01))
        Else
            tieRebar = New Rebar(database, New NodeInput(pt02_02), New NodeInput(pt02_03), Rebar.DefaultDirection, diameter_ud, isOverruling, modality, scale, _
                              hideData, SpecialEnd.SpecialEndType.None, SpecialEnd.SpecialEndType.None)
        End If

        If hookAngle2 = HookAngle.deg180 Then
            tieRebar.BuildMe(New NodeInput(pt03_02))
            tieRebar.BuildMe(New SingleNodeCurvedSectionInput(pt04_01))
            tieRebar.BuildMe(New NodeInput(pt04_02))
        Else
            tieRebar.BuildMe(New NodeInput(pt04_03))
            tieRebar.BuildMe(New NodeInput(pt04_02))
        End If

        tieRebar.IncludeLocalDimensions = Options.Current.Rebar.IncludeLocalDimensions

        mIsvalid = True
        Me.mRebar = tieRebar
    End Sub

    ''' <summary>
    ''' Draws nothing when the constructor exited early, because Rebar is then Nothing.
    ''' </summary>
    Public Sub DrawMe()
        If IsValid Then
            If Not mRebar Is Nothing Then
                Me.Rebar.DrawMe()
            End If
        End If
    End Sub
End Class
