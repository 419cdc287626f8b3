' Measures one section of a bar's centerline and builds the DBText that labels that measurement in
' the drawing. The constructor stores the centerline, the section index and the display settings,
' then SetMe takes the section at that index and dispatches on its runtime type. A StraightSection
' goes to SetMeStraight, which finds two dimension points, their distance along the section, the
' label's sides and its position. A CurvedSection goes to SetMeCurved, which uses arc length,
' radius and angle. Each accepted property change calls SetMe again, so the points, Value, sides
' and Text are recomputed, and IsValid reports whether that rebuild finished.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' LocalDimension è il dimensionamento del sagomato lungo le sezioni che lo formano. Per definirlo occorre inserire un CenterLine, l'indice della Section, il diametro della barra, 
''' il modo di visualizzare la barra, il fattore di conversione da mm a unità di misura, lo stile di testo, e il modo di visualizzazione del testo
''' </summary>
Public Class LocalDimension
    Implements IDisposable

#Region " Fields "

    ''' <summary>
    ''' Centerline of Section
    ''' </summary>
    Private mCenterLine As CenterLine
    ''' <summary>
    ''' Index of Section in CenterLine
    ''' </summary>
    Private mSectionIndex As Integer
    ''' <summary>
    ''' Section 
    ''' </summary>
    Private mSection As Section
    Private mTypeOfSection As String
    ''' <summary>
    ''' Diameter of Rebar
    ''' </summary>
    Private mDiameter_ud As Double
    ''' <summary>
    ''' Modality of dimensioning 
    ''' </summary>
    Private mModality As Rebar.Modality
    ''' <summary>
    ''' Factor for non-autocad dimensioning
    ''' </summary>
    Private mFactor As Double
    ''' <summary>
    ''' Decimal places passed to Math.Round for metric labels; imperial labels take their precision
    ''' from the global options instead.
    ''' </summary>
    Private mDigits As Integer
    ''' <summary>
    ''' Text height in drawing units; it also scales the gap between bar and text and the estimated
    ''' text width.
    ''' </summary>
    Private mTextHeight_ud As Double
    Private mTextStyleId As ObjectId
    ''' <summary>
    ''' Distance between the bar and its label, counted in text heights, so 0.5 with height 2.5 adds
    ''' 1.25.
    ''' </summary>
    Private mUnitarOffset As Double
    ''' <summary>
    ''' May hold a zero vector as passed to the constructor; the Direction getter reports that case
    ''' as the X axis.
    ''' </summary>
    Private mDirection As Vector3d

    Private mViewMode As ViewModality

    ''' <summary>
    ''' Becomes True only when SetMeStraight or SetMeCurved reaches its last line; the failure exits
    ''' in SetMe and the intersection steps set it False.
    ''' </summary>
    Private mIsValid As Boolean

    ''' <summary>
    ''' The ends of the measured straight, which may be moved off the centerline to the bar's edge
    ''' or to a virtual corner; SetMeCurved does not set them.
    ''' </summary>
    Private mDimensionPoint1 As Point3d
    Private mDimensionPoint2 As Point3d
    ''' <summary>
    ''' Projected distance between the dimension points for a straight section, or arc length along
    ''' the centerline for a curved one.
    ''' </summary>
    Private mValue As Double
    ''' <summary>
    ''' A new DBText is created on every rebuild of a straight or curved section.
    ''' </summary>
    Private mText As DBText

    Private mSideLR As SideLR
    Private mSideAB As SideAB

    Private mReferenceAngle As Vector3d

#End Region

#Region " Properties "

    Public ReadOnly Property CenterLine() As CenterLine
        Get
            Return mCenterLine
        End Get
    End Property

    ''' <summary>
    ''' Reference direction that decides which side labels go on; ReferenceAngle and the curved-side
    ''' test both read it.
    ''' </summary>
    Public Property Direction As Vector3d
        Get
            ' Comparing a Vector3d with Nothing compares it with the zero vector, so both tests
            ' catch an unset or zero direction.
            If mDirection = Nothing Or mDirection.Length = 0 Then
                Return Vector3d.XAxis
            End If
            Return mDirection
        End Get
        Set(value As Vector3d)
            If value = Nothing Or value.Length = 0 Then
                mDirection = Vector3d.XAxis
            Else
                mDirection = value
            End If
            ' A changed direction moves the label, so the whole dimension is rebuilt.
            SetMe()
        End Set
    End Property ' Default is reference to XAxix

    Public ReadOnly Property SectionIndex As Integer
        Get
            Return mSectionIndex
        End Get
    End Property

    Public ReadOnly Property Section As Section
        Get
            Return mSection
        End Get
    End Property

    ''' <summary>
    ''' Full name of the section's runtime type, or Nothing before any section has been chosen.
    ''' </summary>
    Public ReadOnly Property TypeOfSection As String
        Get
            If Section Is Nothing Then
                Return Nothing
            End If
            Return Section.GetType.ToString
        End Get
    End Property

    Public Property Diameter_ud As Double
        Get
            Return mDiameter_ud
        End Get
        Set(value As Double)
            mDiameter_ud = value
            ' Diameter feeds both the edge offset of the dimension points and the bar-to-text gap,
            ' so it needs a full rebuild.
            SetMe()
        End Set
    End Property

    Public Property Modality As Rebar.Modality
        Get
            Return mModality
        End Get
        Set(value As Rebar.Modality)
            mModality = value
            SetMe()
        End Set
    End Property

    Public Property Factor As Double
        Get
            Return mFactor
        End Get
        Set(value As Double)
            mFactor = value
            SetMe()
        End Set
    End Property

    Public Property Digits As Integer
        Get
            Return mDigits
        End Get
        Set(value As Integer)
            mDigits = value
            SetMe()
        End Set
    End Property

    Public Property TextHeight_ud As Double
        Get
            Return mTextHeight_ud
        End Get
        Set(value As Double)
            mTextHeight_ud = value
            SetMe()
        End Set
    End Property

    Public Property TextStyleId As ObjectId
        Get
            Return mTextStyleId
        End Get
        Set(value As ObjectId)
            ' An invalid id is ignored: the previous style stays and no rebuild happens.
            If value.IsValid Then
                mTextStyleId = value
                SetMe()
            End If
        End Set
    End Property

    Public Property UnitarOffset As Double
        Get
            Return mUnitarOffset
        End Get
        Set(value As Double)
            mUnitarOffset = value
            SetMe()
        End Set
    End Property

    Public Property ViewMode As ViewModality
        Get
            Return mViewMode
        End Get
        Set(value As ViewModality)
            mViewMode = value
            SetMe()
        End Set
    End Property

    ''' <summary>
    ''' Straight sections show text only for LengthOnly and LengthAngleRadius; curved sections use
    ''' the angle and radius modes.
    ''' </summary>
    Public Enum ViewModality As Byte
        Hide = 0
        LengthOnly = 1
        AngleOnly = 2
        RadiusOnly = 3
        AngleRadius = 4
        LengthAngleRadius = 5
    End Enum

    Public ReadOnly Property IsValid As Boolean
        Get
            Return mIsValid
        End Get
    End Property

    Public ReadOnly Property DimensionPoint1 As Point3d
        Get
            Return mDimensionPoint1
        End Get
    End Property

    Public ReadOnly Property DimensionPoint2 As Point3d
        Get
            Return mDimensionPoint2
        End Get
    End Property

    Public ReadOnly Property Value As Double
        Get
            Return mValue
        End Get
    End Property

    Public ReadOnly Property Text As DBText
        Get
            Return mText
        End Get
    End Property

    Public ReadOnly Property SideLR As SideLR
        Get
            Return mSideLR
        End Get
    End Property

    Public ReadOnly Property SideAB As SideAB
        Get
            Return mSideAB
        End Get
    End Property

    ''' <summary>
    ''' Angle from the X axis to the effective Direction; if that computation throws, the reference
    ''' falls back to 0.
    ''' </summary>
    Public ReadOnly Property ReferenceAngle As Double
        Get
            Try
                Return AngleFromVaToVb(Vector3d.XAxis, Direction)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Read from the global options on every access, so it is the same for every instance and not
    ''' stored here.
    ''' </summary>
    Public ReadOnly Property IncludeThickness As Boolean
        Get
            Return Options.Current.LocalDimension.IncludeThickness
        End Get
    End Property

    ''' <summary>
    ''' The full diameter when thickness is included, otherwise 0; the callers use half of it,
    ''' pushing points to the bar's outer edge.
    ''' </summary>
    Public ReadOnly Property DiameterOffset_ud As Double
        Get
            If IncludeThickness Then
                Return Diameter_ud
            Else
                Return 0.0
            End If
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New(ByVal myCenterLine As CenterLine,
                   ByVal direction As Vector3d,
                   ByVal sectionIndex As Integer,
                   ByVal diameter_ud As Double,
                   ByVal modality As Rebar.Modality,
                   ByVal factor As Double,
                   ByVal digits As Integer,
                   ByVal textHeight_ud As Double,
                   ByVal textStyleId As ObjectId,
                   ByVal unitarOffset As Double,
                   ByVal viewMode As ViewModality)

        ' A missing or empty centerline returns before any field is set or SetMe runs, leaving
        ' every value at its default and IsValid False.
        If myCenterLine Is Nothing Then
            mIsValid = False
            Exit Sub
        Else
            If myCenterLine.Count = 0 Then
                mIsValid = False
                Exit Sub
            End If
        End If


        mCenterLine = myCenterLine
        mSectionIndex = sectionIndex

        mDiameter_ud = diameter_ud

        mModality = modality
        mFactor = factor
        mDigits = digits
        mTextHeight_ud = textHeight_ud
        mTextStyleId = textStyleId
        mUnitarOffset = unitarOffset
        ' The raw direction is stored as passed; the Direction getter applies the X-axis default
        ' when it is read.
        mDirection = direction

        mViewMode = viewMode
        ' All fields are set before this single rebuild, because SetMe reads them through the
        ' properties.
        SetMe()
    End Sub

    ''' <summary>
    ''' Where the section's tangent points relative to the reference direction; SetMeStraight uses
    ''' it to choose SideAB.
    ''' </summary>
    Private Enum Quadrante
        Sinistro = 0
        Destro = 1
        Verticale = 2
    End Enum

#End Region

#Region " Functions "

    ''' <summary>
    ''' Rebuilds the dimension from the current settings, and every setter ends here.
    ''' </summary>
    Private Sub SetMe()
        ' This applies only when imNew is False: an existing text that is still live is released
        ' through Dispose before the rebuild.
        If Not imNew Then 'dopo cambio
            If (Not Text Is Nothing) Then 'se text (nuova sezione) è diverso da nothing allora sto modificando il localdimension
                If Not Text.IsDisposed Then
                    Me.Dispose()
                End If
            End If
        End If

        ' Built without a centerline, the object stays invalid.
        If CenterLine Is Nothing Then Exit Sub
        Dim nSections As Integer = CenterLine.Count

        ' An index past the last section marks the dimension invalid instead of reading outside
        ' the centerline.
        If SectionIndex >= nSections Then
            mIsValid = False
            Exit Sub
        End If

        ' The section is reread on each rebuild, so a centerline changed in place is picked up on
        ' the next property change.
        mSection = CenterLine(SectionIndex)

        ' Dispatch is on the runtime type; a section of any other type ends with IsValid False.
        If TypeOf Section Is StraightSection Then
            Me.SetMeStraight()
            Exit Sub
        End If

        If TypeOf Section Is CurvedSection Then
            Me.SetMeCurved()
            Exit Sub
        End If

        mIsValid = False
    End Sub

    ''' <summary>
    ''' Computes both dimension points, the length, the label sides and the text for a straight
    ''' section. When there are several sections, its neighbours are read as CurvedSection
    ''' instances.
    ''' </summary>
    Private Sub SetMeStraight()

        ' Zero unless thickness is included, so by default the dimension points stay on the
        ' centerline or its corners.
        Dim diameterOffset As Double = DiameterOffset_ud
        Dim nSections As Integer = CenterLine.Count

        Dim tangenteUnitaria As Vector3d = Section.TangenteInitial.GetNormal
        ' versoreDestro and versoreSinistro are opposite unit normals of the tangent; each bend's
        ' sign decides which one the edge offsets use.
        Dim versoreDestro As Vector3d = tangenteUnitaria.GetPerpendicularVector
        Dim versoreSinistro As Vector3d = -1 * versoreDestro

        Dim pointInit As Point3d = Section.PointInitial
        Dim pointfim As Point3d = Section.PointFinal
        ' The midpoint of the section, with a line through it along the tangent, is the base for
        ' both the length projection and the text placement.
        Dim pointEquidistante As Point3d = pointInit + (0.5 * pointInit.GetVectorTo(pointfim))
        Dim line As New Line3d(pointEquidistante, tangenteUnitaria)

        ' The tangent's angle from the X axis; it becomes the text rotation, or that rotation
        ' turned by π.
        Dim angoloUnder360 As Double = AngleFromVaToVb(Vector3d.XAxis, tangenteUnitaria)
        Dim delta As Double = angoloUnder360 - ReferenceAngle

        ' A negative difference is moved up by 2π so the quadrant tests see a positive angle; a
        ' tangent at 0.2 rad with a reference at 6.0 gives -5.8, then about 0.483, which falls in
        ' Destro.
        If delta < 0 Then
            delta = 2 * Math.PI + delta
        End If

        Dim quadr As Quadrante
        ' Open ranges (π/2, 3π/2) give Sinistro, and [0, π/2) or (3π/2, 2π] give Destro; only a
        ' delta of exactly π/2 or 3π/2 reaches Verticale.
        If 0.5 * Math.PI < delta And delta < 1.5 * Math.PI Then
            quadr = Quadrante.Sinistro
        ElseIf (0 <= delta And delta < 0.5 * Math.PI) Or (1.5 * Math.PI < delta And delta <= 2 * Math.PI) Then
            quadr = Quadrante.Destro
        Else
            quadr = Quadrante.Verticale
        End If

        'DimensionPoint1
        If nSections = 1 Then
            ' A lone straight section is measured between its own endpoints.
            mDimensionPoint1 = pointInit
        Else
            ' The first section has no bend before it, so its start only shifts sideways by half
            ' the offset, toward the side given by the sign of the following bend.
            If SectionIndex = 0 Then
                Dim curvedSection As CurvedSection = CenterLine(SectionIndex + 1)
                Dim angoloDev As Double = curvedSection.AngoloDiDeviazioneConSegno
                If angoloDev > 0 Then
                    mDimensionPoint1 = pointInit + (0.5 * diameterOffset) * versoreSinistro
                Else
                    mDimensionPoint1 = pointInit + (0.5 * diameterOffset) * versoreDestro
                End If
            Else
                Dim curvedSection As CurvedSection = CenterLine(SectionIndex - 1)
                Dim angoloDev As Double = curvedSection.AngoloDiDeviazioneConSegno
                Dim raggio As Double = curvedSection.Arco3d.Radius

                ' A bend of at least a quarter turn moves the start back along the tangent and
                ' sideways by radius plus half the offset, giving the corner of the box around the
                ' bend. With radius 10 and offset 2, the start moves 11 back along the tangent.
                If angoloDev >= 0.5 * Math.PI Then

                    mDimensionPoint1 = pointInit +
                                       (0.5 * diameterOffset) * versoreSinistro +
                                       (raggio + 0.5 * diameterOffset) * (-tangenteUnitaria + versoreDestro)
                ElseIf angoloDev <= -0.5 * Math.PI Then

                    mDimensionPoint1 = pointInit +
                                       (0.5 * diameterOffset) * versoreDestro +
                                       (raggio + 0.5 * diameterOffset) * (-tangenteUnitaria + versoreSinistro)

                ElseIf 0.0 < angoloDev And angoloDev < 0.5 * Math.PI Then

                    ' For a gentler bend the start is where the edge-offset line of the previous
                    ' straight, taken along the bend's initial tangent, meets this section's
                    ' edge-offset line: the virtual corner of the two straights.
                    Dim tgIniPrev As Vector3d = curvedSection.TangenteInitial.GetNormal
                    Dim vSinIniPrev As Vector3d = -1 * tgIniPrev.GetPerpendicularVector


                    Dim line1 As New Line3d(curvedSection.PointInitial + (0.5 * diameterOffset) * vSinIniPrev,
                                            tgIniPrev)

                    Dim line2 As New Line3d(pointInit + (0.5 * diameterOffset) * versoreSinistro,
                                            tangenteUnitaria)

                    Dim intersPts As Point3d()

                    ' Any exception from the intersection or from reading its first point, such as
                    ' when no point comes back, marks the dimension invalid and stops before the
                    ' text is built.
                    Try
                        intersPts = line1.IntersectWith(line2)
                        mDimensionPoint1 = intersPts(0)
                    Catch ex As Exception
                        ' errore in intersWith
                        mIsValid = False
                        Exit Sub
                    End Try

                ElseIf -0.5 * Math.PI < angoloDev And angoloDev < 0.0 Then

                    Dim tgIniPrev As Vector3d = curvedSection.TangenteInitial.GetNormal
                    Dim vDesIniPrev As Vector3d = tgIniPrev.GetPerpendicularVector

                    Dim line1 As New Line3d(curvedSection.PointInitial + (0.5 * diameterOffset) * vDesIniPrev,
                                            tgIniPrev)

                    Dim line2 As New Line3d(pointInit + (0.5 * diameterOffset) * versoreDestro, ' linea
                                            tangenteUnitaria)

                    Dim intersPts As Point3d()
                    Try
                        intersPts = line1.IntersectWith(line2)
                        mDimensionPoint1 = intersPts(0)
                    Catch ex As Exception
                        ' errore in intersWith
                        mIsValid = False
                        Exit Sub
                    End Try
                End If
            End If
        End If

        'DimensionPoint2
        If nSections = 1 Then
            ' The end point mirrors the start logic, using the bend after this section and its
            ' final tangent.
            mDimensionPoint2 = pointfim
        Else
            ' The last section has no bend after it, so its end only shifts sideways, by the sign
            ' of the preceding bend.
            If SectionIndex = nSections - 1 Then
                Dim curvedSection As CurvedSection = CenterLine(SectionIndex - 1)
                Dim angoloDev As Double = curvedSection.AngoloDiDeviazioneConSegno
                If angoloDev > 0 Then
                    mDimensionPoint2 = pointfim + (0.5 * diameterOffset) * versoreSinistro
                Else
                    mDimensionPoint2 = pointfim + (0.5 * diameterOffset) * versoreDestro
                End If
            Else
                Dim curvedSection As CurvedSection = CenterLine(SectionIndex + 1)
                Dim angoloDev As Double = curvedSection.AngoloDiDeviazioneConSegno
                Dim raggio As Double = curvedSection.Arco3d.Radius

                If angoloDev >= 0.5 * Math.PI Then

                    ' The end moves forward along the tangent by radius plus half the offset. With
                    ' 100 between endpoints, radius 10 and offset 2 at both ends, the projected
                    ' length becomes 100 + 11 + 11 = 122.
                    mDimensionPoint2 = pointfim +
                                       (0.5 * diameterOffset) * versoreSinistro +
                                       (raggio + 0.5 * diameterOffset) * (tangenteUnitaria + versoreDestro)
                ElseIf angoloDev <= -0.5 * Math.PI Then

                    mDimensionPoint2 = pointfim +
                                       (0.5 * diameterOffset) * versoreDestro +
                                       (raggio + 0.5 * diameterOffset) * (tangenteUnitaria + versoreSinistro)

                ElseIf 0.0 < angoloDev And angoloDev < 0.5 * Math.PI Then

                    ' The bend's final tangent is the direction of the straight after it, so this
                    ' intersection is the virtual corner at the far end.
                    Dim tgFinNext As Vector3d = curvedSection.TangenteFinal.GetNormal
                    Dim vSinFinNext As Vector3d = -1 * tgFinNext.GetPerpendicularVector


                    Dim line1 As New Line3d(curvedSection.PointFinal + (0.5 * diameterOffset) * vSinFinNext,
                                            tgFinNext)

                    Dim line2 As New Line3d(pointfim + (0.5 * diameterOffset) * versoreSinistro,
                                            tangenteUnitaria)

                    Dim intersPts As Point3d()

                    Try
                        intersPts = line2.IntersectWith(line1)
                        mDimensionPoint2 = intersPts(0)
                    Catch ex As Exception
                        ' errore in intersWith
                        mIsValid = False
                        Exit Sub
                    End Try

                ElseIf -0.5 * Math.PI < angoloDev And angoloDev < 0.0 Then

                    Dim tgFinNext As Vector3d = curvedSection.TangenteFinal.GetNormal
                    Dim vDesFinNext As Vector3d = tgFinNext.GetPerpendicularVector

                    Dim line1 As New Line3d(curvedSection.PointFinal + (0.5 * diameterOffset) * vDesFinNext,
                                            tgFinNext)

                    Dim line2 As New Line3d(pointfim + (0.5 * diameterOffset) * versoreDestro, ' linea
                                            tangenteUnitaria)

                    Dim intersPts As Point3d()
                    Try
                        intersPts = line2.IntersectWith(line1)
                        mDimensionPoint2 = intersPts(0)
                    Catch ex As Exception
                        ' errore in intersWith
                        mIsValid = False
                        Exit Sub
                    End Try
                End If
            End If
        End If

        ' Both points are projected onto the centerline line, so sideways offsets do not count and
        ' only their components along the tangent change the length.
        Dim c1 As Point3d = line.GetClosestPointTo(mDimensionPoint1).GetPoint
        Dim c2 As Point3d = line.GetClosestPointTo(mDimensionPoint2).GetPoint

        mValue = c1.DistanceTo(c2)

        'SideLR
        If nSections = 1 Then
            ' A lone section always labels on the Right side.
            mSideLR = SideLR.Right
        Else
            If SectionIndex = 0 Then
                ' An end section labels Right when its single bend has a positive signed angle,
                ' otherwise Left.
                Dim angoloDev As Double = CType(CenterLine(SectionIndex + 1), CurvedSection).AngoloDiDeviazioneConSegno
                Me.mSideLR = If(angoloDev > 0, SideLR.Right, SideLR.Left)
            Else
                If SectionIndex = nSections - 1 Then
                    Dim angoloDev As Double = CType(CenterLine(SectionIndex - 1), CurvedSection).AngoloDiDeviazioneConSegno
                    Me.mSideLR = If(angoloDev > 0, SideLR.Right, SideLR.Left)
                Else
                    Dim curvedSectionPrev As CurvedSection = CenterLine(SectionIndex - 1)
                    Dim curvedSectionNext As CurvedSection = CenterLine(SectionIndex + 1)
                    Dim angoloDevPrev As Double = curvedSectionPrev.AngoloDiDeviazioneConSegno
                    Dim angoloDevNext As Double = curvedSectionNext.AngoloDiDeviazioneConSegno
                    ' A middle section labels Left only when both bends are negative; both
                    ' positive or a mixed pair give Right.
                    If angoloDevPrev > 0 And angoloDevNext > 0 Then
                        mSideLR = SideLR.Right
                    ElseIf angoloDevPrev < 0 And angoloDevNext < 0 Then
                        mSideLR = SideLR.Left
                    Else
                        mSideLR = SideLR.Right
                    End If
                End If
            End If
        End If

        'SideAB
        Select Case quadr

            ' SideAB is chosen from the quadrant and SideLR: Sinistro maps Left to below and Right
            ' to above, Destro swaps these, and Verticale is always above.
            Case Quadrante.Sinistro
                Select Case mSideLR
                    Case SideLR.Left
                        mSideAB = SideAB.below
                    Case SideLR.Right
                        mSideAB = SideAB.above
                End Select

            Case Quadrante.Destro
                Select Case mSideLR
                    Case SideLR.Left
                        mSideAB = SideAB.above
                    Case SideLR.Right
                        mSideAB = SideAB.below
                End Select

            Case Quadrante.Verticale
                mSideAB = SideAB.above

        End Select

        Dim delta_dir As Double

        ' A Thin bar adds no gap for its thickness; any other modality keeps half a diameter
        ' between the centerline and the text.
        If Modality = Rebar.Modality.Thin Then
            delta_dir = 0
        Else
            delta_dir = Diameter_ud
        End If

        mText = New DBText
        ' An invalid style id leaves the new text with its default style.
        If mTextStyleId.IsValid Then
            mText.TextStyleId = mTextStyleId
        End If
        Dim strValue As String = ""

        ' Only these two view modes print the length; every other mode leaves an empty string on a
        ' straight section.
        If Me.ViewMode = ViewModality.LengthOnly Or Me.ViewMode = ViewModality.LengthAngleRadius Then

            If Options.Current.Units.DisplayImperialLocalDimensions Then

                Dim imp As New ImperialDimension(mValue, Options.Current.Units.ModelUnit, Options.Current.Digits.ImperialLocalDimensionPrecision)
                strValue = imp.Text

            Else

                ' Metric text is the length times Factor, rounded to Digits places and formatted
                ' with the current culture; 1234 with factor 0.1 and 1 digit gives 123.4.
                strValue = Math.Round(Factor * mValue, Digits).ToString

            End If

        Else

            strValue = ""

        End If

        mText.TextString = strValue

        Dim dirRot As Double

        ' Pairs that show the text at the tangent's angle; the opposite pairs turn it by π so it
        ' stays the same way up on the other side.
        If (mSideLR = SideLR.Left And mSideAB = SideAB.above) Or (mSideLR = SideLR.Right And mSideAB = SideAB.below) Then
            dirRot = angoloUnder360
        ElseIf (mSideLR = SideLR.Left And mSideAB = SideAB.below) Or (mSideLR = SideLR.Right And mSideAB = SideAB.above) Then
            dirRot = angoloUnder360 + Math.PI
        End If

        mText.Height = TextHeight_ud
        mText.Rotation = dirRot

        ' The width is only estimated, at 0.75 text heights per character scaled by WidthFactor.
        ' For example, 4 characters at height 2.5 give 7.5. Half of it centres the text along the
        ' segment.
        Dim width As Double = Constants.fontWidthFactor * mText.TextString.Count * mText.WidthFactor * mTextHeight_ud
        ' With a non-thin bar of diameter 12, UnitarOffset 0.5 and height 2.5, the gap is 6 + 1.25
        ' = 7.25 drawing units.
        Dim gap As Double = 0.5 * delta_dir + (mUnitarOffset * mTextHeight_ud)
        Dim halfWidth As Double = 0.5 * width

        Dim offset As Vector3d

        Select Case mSideLR
            Case SideLR.Left
                Select Case mSideAB
                    Case SideAB.above
                        ' The position is the text's baseline start, so the offset moves the text
                        ' off the bar by the gap and back by half its width to centre it.
                        offset = (gap * versoreDestro) - (halfWidth * tangenteUnitaria)
                    Case SideAB.below
                        ' When the text is turned by π its baseline faces the bar, so an extra
                        ' text height keeps its top at the gap, and the half width goes forward
                        ' because the reading direction is reversed.
                        offset = ((gap + mTextHeight_ud) * versoreDestro) + (halfWidth * tangenteUnitaria)
                End Select
            Case SideLR.Right
                Select Case mSideAB
                    Case SideAB.above
                        offset = (gap * versoreSinistro) + (halfWidth * tangenteUnitaria)
                    Case SideAB.below
                        offset = ((gap + mTextHeight_ud) * versoreSinistro) - (halfWidth * tangenteUnitaria)
                End Select
        End Select

        ' The label sits at the section's midpoint plus the side offset; only after that is the
        ' dimension marked valid.
        mText.Position = pointEquidistante + offset
        mIsValid = True

    End Sub

    ''' <summary>
    ''' Labels a curved section with its radius, turning angle and arc length, placed outside the
    ''' arc's midpoint.
    ''' </summary>
    Private Sub SetMeCurved()

        Dim curvedSection As CurvedSection = Section

        ' The angle's sign only sets the bend's turning direction, so the magnitude is used for
        ' both text and length.
        Dim angoloDevAssRad As Double = Math.Abs(curvedSection.AngoloDiDeviazioneConSegno)
        Dim angoloDevAssGrad As Double = (180.0 / Math.PI) * angoloDevAssRad

        Dim raggio As Double = curvedSection.Arco3d.Radius
        ' Arc length along the centerline: a quarter turn of radius 20 gives about 31.416, and the
        ' angle text rounds to 90.
        Dim lunArco As Double = angoloDevAssRad * raggio

        mValue = lunArco


        Dim strRaggio As String
        Dim strAngolo As String = Math.Round(angoloDevAssGrad, 0).ToString

        Dim strLunArco As String

        If Options.Current.Units.DisplayImperialLocalDimensions Then

            Dim imp As New ImperialDimension(raggio, Options.Current.Units.ModelUnit, Options.Current.Digits.ImperialLocalDimensionPrecision)
            strRaggio = imp.Text

            Dim imp2 As New ImperialDimension(lunArco, Options.Current.Units.ModelUnit, Options.Current.Digits.ImperialLocalDimensionPrecision)
            strLunArco = imp2.Text

        Else

            ' Radius and arc length are scaled by Factor and rounded to mDigits places, while the
            ' angle is always rounded to whole degrees.
            strRaggio = Math.Round(Factor * raggio, mDigits).ToString
            strLunArco = Math.Round(Factor * lunArco, mDigits).ToString

        End If


        Dim midLine As New LineSegment3d(curvedSection.Arco3d.Center, curvedSection.PointInitial)
        ' Turning the centre-to-start segment by half the signed angle about Z brings its end to
        ' the middle of the arc.
        midLine.RotateBy(0.5 * curvedSection.AngoloDiDeviazioneConSegno, Vector3d.ZAxis, curvedSection.Arco3d.Center)

        ' Measured from the arc's midpoint on the centerline, without the diameter offset used for
        ' straight points.
        Dim insertionPoint As Point3d = midLine.EndPoint
        ' radial is the unit direction from the arc centre outward; arcTangent runs along the arc
        ' at its midpoint.
        Dim radial As Vector3d = (midLine.EndPoint - midLine.StartPoint) / midLine.Length
        Dim arcTangent As Vector3d = radial.CrossProduct(Vector3d.ZAxis)

        ' The text runs along the arc's tangent at its midpoint.
        Dim angPhiPerpRad As Double = AngleFromVaToVb(Vector3d.XAxis, arcTangent)
        ' The label goes above when the angle from Direction to the outward radial lies in (0, π],
        ' otherwise below.
        Dim dirRefPhiOrdRad As Double = AngleFromVaToVb(Direction, radial)

        If dirRefPhiOrdRad > 0 And dirRefPhiOrdRad <= Math.PI Then
            mSideAB = SideAB.above
        Else
            mSideAB = SideAB.below
        End If

        Dim dirRot As Double
        ' Below rotates the text by π, as on straight sections, so it does not read the wrong way
        ' up.
        Select Case mSideAB
            Case SideAB.above
                dirRot = angPhiPerpRad
            Case SideAB.below
                dirRot = angPhiPerpRad + Math.PI
        End Select

        mText = New DBText
        If mTextStyleId.IsValid Then
            mText.TextStyleId = mTextStyleId
        End If

        ' LengthOnly matches no case here, so the text string is left as the new DBText has it.
        Select Case ViewMode
                '0 Hide
                '1 LengthOnly
                '2 AngleOnly
                '3 RadiusOnly
                '4 AngleRadius
                '5 LengthAngleRadius

            Case ViewModality.AngleOnly
                mText.TextString = strAngolo & "°"

            Case ViewModality.RadiusOnly
                mText.TextString = "R" & strRaggio

            Case ViewModality.AngleRadius
                mText.TextString = "R" & strRaggio & " " & strAngolo & "°"

            Case ViewModality.Hide
                mText.TextString = ""

            Case ViewModality.LengthAngleRadius
                mText.TextString = "R" & strRaggio & " " & strAngolo & "° L" & strLunArco

        End Select

        mText.Height = TextHeight_ud

        mText.Rotation = dirRot

        Dim delta_dir As Double
        If Modality = Rebar.Modality.Thin Then
            delta_dir = 0
        Else
            delta_dir = Diameter_ud
        End If

        Dim width As Double
        ' Unlike the straight case, this estimate does not include the text's WidthFactor; "R20
        ' 90°" has 7 characters.
        width = mText.TextString.Length * Constants.fontWidthFactor * mText.Height

        Dim insertionPointText As Point3d

        insertionPointText = insertionPoint

        Select Case SideAB

            Case SideAB.above
                ' Above moves the baseline outward by half the bar thickness plus UnitarOffset
                ' text heights, then back by half the width along the arc tangent to centre it.
                insertionPointText = insertionPoint +
                  (0.5 * delta_dir + Me.UnitarOffset * mText.Height) * radial +
                                      0.5 * width * (-arcTangent)
            Case SideAB.below
                ' Below adds one more text height and shifts the other way, since the text is
                ' turned by π.
                insertionPointText = insertionPoint +
                                   (0.5 * delta_dir + (1 + UnitarOffset) * mText.Height) * radial +
                                   0.5 * width * (arcTangent)
        End Select

        ' Unlike SetMeStraight, this path has no early exit, so it always ends with the dimension
        ' marked valid.
        mText.Position = insertionPointText
        mIsValid = True

    End Sub
#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)

        ' The text is released only on an explicit Dispose call, never from a finalizer path; the
        ' flag is set either way.
        If Not Me.disposedValue Then
            If disposing Then
                If Me.mText IsNot Nothing Then
                    Me.mText.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per gestire correttamente il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        ' The class defines no finalizer here, so this only tells the runtime not to run one for
        ' this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' SetMe releases an existing text before rebuilding only when this flag is False.
    ''' </summary>
    Private imNew As Boolean = True 'indica che l'istanza è stata appena aggiunta al database e non è mai stata modificata

End Class
