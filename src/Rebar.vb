' Models a reinforcing bar as two parallel chains of straight and curved sections: CenterLine and
' OverruledCenterLine. It builds the bar node by node through BuildMe, draws it into an AutoCAD
' block table record with DrawMe, and rebuilds it from a polyline that carries rebar xdata. When
' IsOverruling is True, drawing writes one zero-width polyline through the centre line and stores
' diameter, modality, scale, direction, hide flags and end types as xdata. Otherwise it draws a
' cached outline polyline, the local dimension texts and the two special ends. EraseMe removes
' what DrawMe added, so DrawMe and EraseMe are meant to be called in turn.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Internal
Imports Autocad = Autodesk.AutoCAD
Imports zalranex.AutoRebarX

Public Class Rebar
    Implements IDisposable

#Region "Fields"
    Private mDatabase As Autodesk.AutoCAD.DatabaseServices.Database
    ''' <summary>
    ''' Section chain drawn by GetThickPolyline, GetDoublePolyline and the overruling DrawMe branch;
    ''' with IsOverruling True, BuildMe keeps its straight sections unshortened and meeting at the
    ''' picked nodes.
    ''' </summary>
    Private mCenterLine As CenterLine
    ''' <summary>
    ''' Parallel section chain that BuildMe always fills with shortened straights and bending arcs;
    ''' its lengths decide whether a new bend fits.
    ''' </summary>
    Private mOverruledCenterLine As CenterLine
    Private mPolylineObjectId As ObjectId
    Private mIsOverruling As Boolean
    ''' <summary>
    ''' Zero means unset; CurrentModality then reports Thin without storing it.
    ''' </summary>
    Private mCurrentModality As Modality
    Private mDirection As Vector3d
    Private mHideData As HideData
    Private mPolyline As Polyline ' repository of the polyline matching the rebar
    Private mLocalDimensionList As LocalDimensionList
    Private mIncludeLocalDimensions As Boolean
    Private mScale As Double
    Private mSpecialEnd1Type As SpecialEnd.SpecialEndType
    Private mSpecialEnd2Type As SpecialEnd.SpecialEndType
    ''' <summary>
    ''' Holds the instance built by the last read of SpecialEnd1; EraseMe erases this instance's
    ''' objects, so it matches what DrawMe drew only if SpecialEnd1 was not read in between.
    ''' </summary>
    Private mSpecialEnd1 As SpecialEnd
    Private mSpecialEnd2 As SpecialEnd
    ''' <summary>
    ''' Built on first read of DBObjectCollection and kept; later changes to the bar are not
    ''' reflected in it.
    ''' </summary>
    Private mDBObjectCollection As DBObjectCollection
    Private m_linkedHandles As List(Of Handle)
    Private _Diameter_ud As Double
#End Region

#Region "Properties"


    Public ReadOnly Property Database() As Autodesk.AutoCAD.DatabaseServices.Database
        Get
            ' Falls back to the working database when no database was given; the result is cached
            ' from then on.
            If mDatabase Is Nothing Then mDatabase = HostApplicationServices.WorkingDatabase
            Return mDatabase
        End Get
    End Property

    ''' <summary>
    ''' Chooses the shape the Polyline property builds: zero-width line, line with width equal to
    ''' the diameter, or closed outline offset by half the diameter on each side.
    ''' </summary>
    Public Enum Modality
        Thin = 1
        Thick = 2
        DoubleLine = 3
    End Enum


    Public Property Diameter_ud As Double
        Get
            Return _Diameter_ud
        End Get
        Set(ByVal value_ud As Double)
            _Diameter_ud = value_ud
        End Set
    End Property

    Public ReadOnly Property CrossSection_ud As Double
        Get
            ' Circle area from the diameter, e.g. Diameter_ud 20 gives 3.1416 * 400 / 4 = 314.16
            ' in squared drawing units.
            Return Math.PI * Me.Diameter_ud ^ 2 / 4
        End Get
    End Property

    Default Public ReadOnly Property CrossSection(modelUnit As UnitsValue, desiredUnit As UnitsValue) As Double
        Get
            ' The value Units.Convert gives for one model unit is squared, because an area scales
            ' with the square of a length factor; a factor of 0.1 turns 314.16 into 3.1416.
            Return (Units.Convert(1, modelUnit, desiredUnit)) ^ 2 * CrossSection_ud
        End Get
    End Property

    Public ReadOnly Property Volume_ud As Double
        Get
            Return CrossSection_ud * Length_ud
        End Get
    End Property

    Public ReadOnly Property Mass(modelUnits As Autodesk.AutoCAD.DatabaseServices.UnitsValue, massUnits As UnitsOfMass) As Double
        Get
            Dim conversion_factor_density_core = Units.Convert(1I, modelUnits, UnitsValue.Meters)
            Dim conversion_factor_output As Double = Units.Convert(1I, UnitsOfMass.Kilograms, massUnits)
            ' The length factor to meters is cubed so Volume_ud, which is in cubed model units,
            ' matches the per-cubic-meter density constant; the mass factor then converts
            ' kilograms to the requested mass unit.
            Return conversion_factor_output * Constants.SteelWeight_kgm3 * conversion_factor_density_core ^ 3 * Volume_ud
        End Get
    End Property


    Public ReadOnly Property CenterLine As CenterLine
        Get
            Return mCenterLine
        End Get
    End Property

    Public Property Direction As Vector3d
        Get
            ' A Vector3d compared with Nothing is its default zero vector, so both tests catch an
            ' unset direction and fall back to the UCS X axis.
            If mDirection = Nothing Or mDirection.IsZeroLength() Then
                mDirection = DefaultDirection
            End If
            Return mDirection
        End Get
        Set(ByVal value As Vector3d)
            If value = Nothing Or value.IsZeroLength() Then
                mDirection = DefaultDirection
            Else
                mDirection = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Read from the working database on every call, not from this bar's Database, so it follows
    ''' the UCS current at the time of the read.
    ''' </summary>
    Public Shared ReadOnly Property DefaultDirection As Vector3d
        Get
            Return HostApplicationServices.WorkingDatabase.Ucsxdir
        End Get
    End Property

    Public ReadOnly Property HideData As HideData
        Get
            Return mHideData
        End Get
    End Property

    Public ReadOnly Property OverruledCenterLine As CenterLine
        Get
            Return mOverruledCenterLine
        End Get
    End Property

    Public ReadOnly Property PolylineObjectId As ObjectId
        Get
            Return mPolylineObjectId
        End Get
    End Property

    Public ReadOnly Property IsOverruling As Boolean
        Get
            Return mIsOverruling
        End Get
    End Property


    Public ReadOnly Property Length_ud As Double
        Get
            Dim Lunghezza As Double = 0
            ' The length source follows a global option: the sum of the local dimension values, or
            ' the true length of the section chain; any other mode leaves the result at 0.
            If Options.Current.Mark.RebarLengthModality = Options.RebarLengthCalculationMode.SumOfDimensions Then
                Lunghezza = Me.LocalDimensionList.SumOfDimensionValues
            ElseIf Options.Current.Mark.RebarLengthModality = Options.RebarLengthCalculationMode.ActualLength Then
                ' Only StraightSection and CurvedSection add length; a section of any other type
                ' is skipped.
                For Each myTratto As Section In Me.CenterLine
                    If TypeOf myTratto Is StraightSection Then
                        Dim mySTraightsection As StraightSection = DirectCast(myTratto, StraightSection)
                        Lunghezza += mySTraightsection.Lunghezza
                    ElseIf TypeOf myTratto Is CurvedSection Then
                        Dim myCurvedSection As CurvedSection = DirectCast(myTratto, CurvedSection)
                        Lunghezza += myCurvedSection.Lunghezza
                    End If

                Next
            End If
            Return Lunghezza

        End Get
    End Property

    Public Property CurrentModality As Modality
        Get
            ' Assigning to the property name inside Get sets the return value, so an unset
            ' modality reads as Thin while mCurrentModality stays 0.
            If mCurrentModality = 0 Then
                CurrentModality = Modality.Thin
            Else
                Return mCurrentModality
            End If

        End Get
        Set(ByVal value As Modality)
            mCurrentModality = value
        End Set
    End Property

    Protected Friend ReadOnly Property Polyline As Polyline
        Get
            ' Built on first read and cached until EraseMe erases it, so the next DrawMe draws the
            ' centre line as it is then.
            If IsNothing(mPolyline) = False Then
                Return mPolyline
            Else
                ' An unset modality reads as Thin here, so the Select always matches one case for
                ' the three defined values.
                Select Case CurrentModality
                    Case Rebar.Modality.Thin
                        mPolyline = GetThickPolyline(0.0)
                    Case Rebar.Modality.Thick
                        mPolyline = GetThickPolyline(Diameter_ud)
                    Case Rebar.Modality.DoubleLine
                        mPolyline = GetDoublePolyline()
                End Select
                Return mPolyline
            End If
        End Get
    End Property

    ''' <summary>
    ''' Adds one vertex per section at its initial point, then the final point of the last section,
    ''' so n sections give n+1 vertices; every segment gets the given start and end width.
    ''' </summary>
    Private Function GetThickPolyline(ByVal thickness_ud As Double) As Polyline
        Dim myPolyline As Polyline = New Polyline
        Dim indice As Integer = 0
        For Each myTratto As Section In Me.CenterLine
            AppendiVertice(myTratto, SectionPoint.Initial, myPolyline, indice, thickness_ud)
            indice += 1
        Next
        ' The closing vertex comes from the last section's final point, so the chain must hold at
        ' least one section.
        Dim trattoLast As Section = CenterLine(CenterLine.Count - 1)
        AppendiVertice(trattoLast, SectionPoint.Final, myPolyline, indice, thickness_ud)

        Return myPolyline
    End Function

    Private Enum Verso
        Dritto
        Rovescio
    End Enum

    Private Enum SectionPoint
        Initial
        Final
    End Enum

    ''' <summary>
    ''' Builds a closed outline: forward along the sections offset by plus half the diameter, then
    ''' backward offset by minus half the diameter. For a single 10-unit straight section with
    ''' diameter 2, this gives 2*1+3 = 5 vertices, tracing a 10 by 2 band.
    ''' </summary>
    Private Function GetDoublePolyline() As Polyline
        Dim Polyline As Polyline = New Polyline
        Dim indice As Integer = 0
        For Each myTratto As Section In Me.CenterLine
            AppendiVertice(myTratto, SectionPoint.Initial, Polyline, indice, 0.0, Diameter_ud / 2)
            indice += 1
        Next
        Dim trattoLast As Section = CenterLine(CenterLine.Count - 1)
        AppendiVertice(trattoLast, SectionPoint.Final, Polyline, indice, 0.0, Diameter_ud / 2)
        indice += 1

        ' The reverse pass starts each segment at a section's final point; AppendiVertice negates
        ' the bulge there because the arc is traversed backwards.
        For i As Integer = CenterLine.Count - 1 To 0 Step -1
            Dim myTratto As Section = Me.CenterLine(i)
            AppendiVertice(myTratto, SectionPoint.Final, Polyline, indice, 0.0, -1 * Diameter_ud / 2, Verso.Rovescio)
            indice += 1
        Next
        Dim trattoFirst As Section = Me.CenterLine(0)
        ' The opposite-side start point gets no bulge, so the end face of the bar closes with a
        ' straight segment.
        AppendiVertice(trattoFirst, SectionPoint.Initial, Polyline, indice, 0.0, -1 * Diameter_ud / 2, Verso.Rovescio)
        indice += 1
        ' Repeats the forward start point with the first section's forward bulge before the
        ' polyline is flagged closed.
        AppendiVertice(Me.CenterLine(0), SectionPoint.Initial, Polyline, indice, 0.0, Diameter_ud / 2, Verso.Dritto)
        Polyline.Closed = True
        Return Polyline
    End Function

    Protected Friend ReadOnly Property LocalDimensionList As LocalDimensionList
        Get
            Return mLocalDimensionList
        End Get
    End Property

    Public Property IncludeLocalDimensions As Boolean
        Get
            Return mIncludeLocalDimensions
        End Get
        Set(ByVal value As Boolean)
            mIncludeLocalDimensions = value
        End Set
    End Property


    Public Property Scale As Double
        Get
            Return mScale
        End Get
        Set(ByVal value As Double)
            ' A zero or negative scale is replaced by the scale from the current options, so
            ' mScale is positive as long as that option is.
            If value <= 0.0 Then value = Options.Current.Scale
            mScale = value
        End Set
    End Property

    Public Property SpecialEnd1Type As SpecialEnd.SpecialEndType
        Get
            Return mSpecialEnd1Type
        End Get
        Set(ByVal value As SpecialEnd.SpecialEndType)
            mSpecialEnd1Type = value
        End Set
    End Property
    Public Property SpecialEnd2Type As SpecialEnd.SpecialEndType
        Get
            Return mSpecialEnd2Type
        End Get
        Set(ByVal value As SpecialEnd.SpecialEndType)
            mSpecialEnd2Type = value
        End Set
    End Property


    Public ReadOnly Property SpecialEnd1 As SpecialEnd
        Get
            ' Each read builds a fresh end object from the current end type and centre line; None
            ' and any unlisted type both give a plain SpecialEnd.
            Select Case SpecialEnd1Type
                Case SpecialEnd.SpecialEndType.None
                    mSpecialEnd1 = New SpecialEnd
                Case SpecialEnd.SpecialEndType.Section
                    ' The initial tangent is negated so the end at the first vertex points
                    ' outward, away from the body of the bar.
                    mSpecialEnd1 = New SpecialEndCrossSection(CenterLine.VerticeInitial, -CenterLine.TrattoInitial.TangenteInitial, Diameter_ud)
                Case SpecialEnd.SpecialEndType.Thread
                    mSpecialEnd1 = New SpecialEndThread(CenterLine.VerticeInitial, -CenterLine.TrattoInitial.TangenteInitial, Diameter_ud)
                Case SpecialEnd.SpecialEndType.Coupler
                    mSpecialEnd1 = New SpecialEndCoupler(CenterLine.VerticeInitial, -CenterLine.TrattoInitial.TangenteInitial, Diameter_ud)
                Case Else
                    mSpecialEnd1 = New SpecialEnd
            End Select
            Return mSpecialEnd1
        End Get
    End Property

    Public ReadOnly Property SpecialEnd2 As SpecialEnd
        Get
            Select Case SpecialEnd2Type
                Case SpecialEnd.SpecialEndType.None
                    mSpecialEnd2 = New SpecialEnd
                Case SpecialEnd.SpecialEndType.Section
                    ' The second end sits at the final vertex and uses the final tangent
                    ' unchanged, which already points outward there.
                    mSpecialEnd2 = New SpecialEndCrossSection(CenterLine.VerticeFinal, CenterLine.TrattoFinal.TangenteFinal, Diameter_ud)
                Case SpecialEnd.SpecialEndType.Thread
                    mSpecialEnd2 = New SpecialEndThread(CenterLine.VerticeFinal, CenterLine.TrattoFinal.TangenteFinal, Diameter_ud)
                Case SpecialEnd.SpecialEndType.Coupler
                    mSpecialEnd2 = New SpecialEndCoupler(CenterLine.VerticeFinal, CenterLine.TrattoFinal.TangenteFinal, Diameter_ud)
                Case Else
                    mSpecialEnd2 = New SpecialEnd
            End Select
            Return mSpecialEnd2
        End Get
    End Property

    Public ReadOnly Property DBObjectCollection As DBObjectCollection
        Get
            ' Collects the outline polyline, each local dimension text and both special ends once;
            ' reading it creates the cached Polyline if it did not exist yet.
            If mDBObjectCollection Is Nothing Then
                mDBObjectCollection = New DBObjectCollection
                mDBObjectCollection.Add(Me.Polyline)
                For Each Dim1 As LocalDimension In LocalDimensionList
                    mDBObjectCollection.Add(Dim1.Text)
                Next
                For Each myDBObj As DBObject In Me.SpecialEnd1.DBObjectCollection
                    mDBObjectCollection.Add(myDBObj)
                Next
                For Each myDBObj As DBObject In Me.SpecialEnd2.DBObjectCollection
                    mDBObjectCollection.Add(myDBObj)
                Next
            End If
            Return mDBObjectCollection
        End Get
    End Property

    Public ReadOnly Property Handle As Handle
        Get
            ' Only an overruling bar is stored as a single polyline whose handle identifies it;
            ' otherwise a default Handle is returned.
            If Me.IsOverruling Then
                Return Me.PolylineObjectId.Handle
            Else
                Return New Handle
            End If
        End Get
    End Property

    ''' <summary>
    ''' Lista dei handle delle annotazioni catene associate all'armatura
    ''' </summary>
    Public ReadOnly Property LinkedHandles As List(Of Handle)
        Get
            ' Created empty on first read, so callers never get Nothing.
            If (m_linkedHandles Is Nothing) Then
                m_linkedHandles = New List(Of Handle)
            End If
            Return m_linkedHandles
        End Get
    End Property

#End Region

#Region "Public constructors"
    ''' <summary>
    ''' Constructors come in pairs; the longer form of each pair also sets the two special end types
    ''' after SetMe has run.
    ''' </summary>
    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myNodeInput1 As NodeInput, ByVal myNodeInput2 As NodeInput, ByVal xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        SetMe(myDatabase, myNodeInput1, myNodeInput2, xDirection, diameter_ud, isOverruling, modality, scale, hideData)
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myNodeInput1 As NodeInput, ByVal myNodeInput2 As NodeInput, ByVal xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData, specialEnd1Type As SpecialEnd.SpecialEndType, specialEnd2Type As SpecialEnd.SpecialEndType)
        SetMe(myDatabase, myNodeInput1, myNodeInput2, xDirection, diameter_ud, isOverruling, modality, scale, hideData)
        ' Set after SetMe, so SetLocalDimensionList has already run before these values exist.
        mSpecialEnd1Type = specialEnd1Type
        mSpecialEnd2Type = specialEnd2Type
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal nodeInputIn As NodeInput, ByVal twoNodesCurvedSectionInputIn As TwoNodesCurvedSectionInput, ByVal xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        SetMe(myDatabase, nodeInputIn, twoNodesCurvedSectionInputIn, xDirection, diameter_ud, isOverruling, modality, scale, hideData)
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal nodeInputIn As NodeInput, ByVal twoNodesCurvedSectionInputIn As TwoNodesCurvedSectionInput, ByVal xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData, specialEnd1Type As SpecialEnd.SpecialEndType, specialEnd2Type As SpecialEnd.SpecialEndType)
        SetMe(myDatabase, nodeInputIn, twoNodesCurvedSectionInputIn, xDirection, diameter_ud, isOverruling, modality, scale, hideData)
        mSpecialEnd1Type = specialEnd1Type
        mSpecialEnd2Type = specialEnd2Type
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal firstSection As Section, ByVal xDIrection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        SetMe(myDatabase, firstSection, xDIrection, diameter_ud, isOverruling, modality, scale, hideData)
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal firstSection As Section, ByVal xDIrection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData, specialEnd1Type As SpecialEnd.SpecialEndType, specialEnd2Type As SpecialEnd.SpecialEndType)
        SetMe(myDatabase, firstSection, xDIrection, diameter_ud, isOverruling, modality, scale, hideData)
        mSpecialEnd1Type = specialEnd1Type
        mSpecialEnd2Type = specialEnd2Type
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myCenterLine As CenterLine, ByVal myOverruledCenterLine As CenterLine, ByVal xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        SetMe(myDatabase, myCenterLine, myOverruledCenterLine, xDirection, diameter_ud, isOverruling, modality, scale, hideData)
    End Sub

    Friend Sub New(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myCenterLine As CenterLine, ByVal myOverruledCenterLine As CenterLine, ByVal xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData, specialEnd1Type As SpecialEnd.SpecialEndType, specialEnd2Type As SpecialEnd.SpecialEndType)
        SetMe(myDatabase, myCenterLine, myOverruledCenterLine, xDirection, diameter_ud, isOverruling, modality, scale, hideData)
        mSpecialEnd1Type = specialEnd1Type
        mSpecialEnd2Type = specialEnd2Type
    End Sub

    ''' <summary>
    ''' Both centre lines start from a single straight section between the two node points.
    ''' </summary>
    Private Sub SetMe(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myNodeInput1 As NodeInput, ByVal myNodeInput2 As NodeInput, xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        mDatabase = myDatabase
        Direction = xDirection
        Me.Diameter_ud = diameter_ud
        mIsOverruling = isOverruling
        mCurrentModality = modality
        ' Scale must be set before SetLocalDimensionList, which derives the text height from it
        ' and the text style from Database.
        Me.Scale = scale
        Dim mystraightSectionData As InitialStraightSectionData = New InitialStraightSectionData(myNodeInput1.Point, myNodeInput2.Point)
        mCenterLine = New CenterLine(mystraightSectionData)
        ' The same section data seeds both chains, so both start identical.
        mOverruledCenterLine = New CenterLine(mystraightSectionData)
        mHideData = hideData
        SetLocalDimensionList()
    End Sub

    Private Sub SetMe(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal nodeInputIn As NodeInput, ByVal twoNodesCurvedSectionInputIn As TwoNodesCurvedSectionInput, xDirection As Vector3d, ByVal diameterIn As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        mDatabase = myDatabase

        Direction = xDirection
        Diameter_ud = diameterIn
        mIsOverruling = isOverruling
        mCurrentModality = modality
        Me.Scale = scale
        mHideData = hideData
        ' If the node and both curve points lie on one line, the first section is a straight from
        ' the node to Point2 and Point1 is dropped; otherwise an arc through all three points is
        ' used.
        If Utility.Sono3PuntiAllineati(nodeInputIn.Point, twoNodesCurvedSectionInputIn.Point1, twoNodesCurvedSectionInputIn.Point2) = True Then
            Dim myInitialStraightSectiondata = New InitialStraightSectionData(nodeInputIn.Point, twoNodesCurvedSectionInputIn.Point2)
            mCenterLine = New CenterLine(myInitialStraightSectiondata)
            mOverruledCenterLine = New CenterLine(myInitialStraightSectiondata)
        Else
            Dim myInitialCurvedSectionData As InitialCurvedSectionData = New InitialCurvedSectionData(nodeInputIn.Point, twoNodesCurvedSectionInputIn.Point1, twoNodesCurvedSectionInputIn.Point2)
            mCenterLine = New CenterLine(myInitialCurvedSectionData)
            mOverruledCenterLine = New CenterLine(myInitialCurvedSectionData)
        End If
        SetLocalDimensionList()
    End Sub

    Private Sub SetMe(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal firstSection As Section, xDIrection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        mDatabase = myDatabase

        mIsOverruling = isOverruling
        mCenterLine = New CenterLine(firstSection)
        mOverruledCenterLine = New CenterLine(firstSection)
        Direction = xDIrection
        Me.Diameter_ud = diameter_ud
        mCurrentModality = modality
        Me.Scale = scale
        mHideData = hideData
        SetLocalDimensionList()
    End Sub

    Private Sub SetMe(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myCenterLine As CenterLine, ByVal myOverruledCenterline As CenterLine, xDirection As Vector3d, ByVal diameter_ud As Double, ByVal isOverruling As Boolean, ByVal modality As Modality, ByVal scale As Double, ByVal hideData As HideData)
        ' Only the overruled line is checked for Nothing; the given chains are kept by reference,
        ' not copied.
        If myOverruledCenterline Is Nothing Then Throw New ArgumentNullException("myOverruledCenterline")
        mDatabase = myDatabase
        mCenterLine = myCenterLine
        Direction = xDirection
        mOverruledCenterLine = myOverruledCenterline
        Me.Diameter_ud = diameter_ud
        mIsOverruling = isOverruling
        mCurrentModality = modality
        Me.Scale = scale
        mHideData = hideData
        SetLocalDimensionList()
    End Sub

    Private Sub SetLocalDimensionList()
        ' Built from this bar and the current options for factor, digits, text height at this
        ' scale, text style and offset, plus the hide flags.
        mLocalDimensionList = New LocalDimensionList(Me, Options.Current.LocalDimension.Factor(), Options.Current.Digits.LocalDimensionDigits, Options.Current.LocalDimension.TextHeight_ud(Me.Scale), Styles.TextStyle.Id(Me.Database), Options.Current.LocalDimension.UnitarOffset, Me.HideData)
    End Sub

#End Region

#Region "Methods"


    ''' <summary>
    ''' Draws into the named block table record and records the id of the added polyline in
    ''' mPolylineObjectId for EraseMe and Handle.
    ''' </summary>
    Public Sub DrawMe(ByVal BlockTableRecordName As String)

        ' Aggiunge un polilinea allo spazio copia dei valori
        Dim myPolyline As Polyline
        ' The overruling form stores the bar as one polyline tagged with xdata, so GetRebar can
        ' rebuild the bar from it later.
        If Me.IsOverruling = True Then
            XdataAutoRebar.RegisterAutoRebarXdataAppNames(Me.Database)
            ' Uses a fresh zero-width polyline from CenterLine, whatever CurrentModality is; the
            ' modality travels in the xdata instead.
            myPolyline = Me.GetThickPolyline(0)
            myPolyline.LayerId = zalranex.AutoRebarX.Layers.GetId(Me.Database, zalranex.AutoRebarX.Layers.Key.AutoRebar)
            mPolylineObjectId = Utility.AddToBTR(Me.Database, myPolyline, BlockTableRecordName)
            Dim xdataRebar = New XdataRebar With _
                    {.Diameter_ud = Me.Diameter_ud, _
                    .Modality = Me.CurrentModality, _
                    .IncludeLocalDimensions = Me.IncludeLocalDimensions, _
                    .Scale = Me.Scale, _
                    .Direction = Me.Direction, _
                    .Hide45 = Me.HideData.Hide45, _
                    .Hide90 = Me.HideData.Hide90, _
                    .Hide135 = Me.HideData.Hide135, _
                    .SpecialEnd1Type = Me.SpecialEnd1Type, _
                    .SpecialEnd2Type = Me.SpecialEnd2Type}
            xdataRebar.Write(mPolylineObjectId)
        Else
            ' Uses the cached Polyline, which is why EraseMe must clear the cache before the next
            ' draw.
            myPolyline = Me.Polyline
            myPolyline.LayerId = zalranex.AutoRebarX.Layers.GetId(Me.Database, zalranex.AutoRebarX.Layers.Key.BarContour)
            mPolylineObjectId = Utility.AddToBTR(Me.Database, myPolyline, BlockTableRecordName)
            ' Dimension texts are drawn only on request, but both special ends are always added,
            ' even when they are plain SpecialEnd objects.
            If Me.IncludeLocalDimensions Then Utility.AddToBTR(Me.Database, Me.LocalDimensionList.DBObjectCollection, BlockTableRecordName)
            Utility.AddToBTR(Me.Database, Me.SpecialEnd1.DBObjectCollection, BlockTableRecordName)
            Utility.AddToBTR(Me.Database, Me.SpecialEnd2.DBObjectCollection, BlockTableRecordName)
        End If
    End Sub

    Public Sub DrawMe()
        ' The current space is opened inside a transaction that stays open while the named
        ' overload adds the entities, and is committed afterwards.
        Using myTransaction As Transaction = Me.Database.TransactionManager.StartTransaction
            Dim myBlocktablerecord As BlockTableRecord = Me.Database.CurrentSpaceId.GetObject(OpenMode.ForRead)
            DrawMe(myBlocktablerecord.Name)
            myTransaction.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Erases the polyline drawn last; for a non-overruling bar, it also erases the dimension texts
    ''' and end objects and prepares new texts.
    ''' </summary>
    Public Sub EraseMe()
        Utility.EraseEntity(Me.PolylineObjectId)
        If Me.IsOverruling = False Then
            ' The erased outline stays in the database, so it cannot be added again.
            mPolyline = Nothing
            Utility.EraseEntity(Me.Database, Me.LocalDimensionList.DBObjectCollection)
            ' New texts for the next DrawMe, also when no section is added or removed before it.
            Me.LocalDimensionList.Update()
            ' Uses the end objects cached by the last SpecialEnd reads, which DrawMe made when it
            ' drew them.
            Utility.EraseEntity(Me.Database, mSpecialEnd1.DBObjectCollection)
            Utility.EraseEntity(Me.Database, mSpecialEnd2.DBObjectCollection)
        End If
    End Sub

    ''' <summary>
    ''' Appends an arc through the given point that continues the last section, to both chains.
    ''' </summary>
    Public Function BuildMe(ByVal mySingleNodeCurvedSectionInput As SingleNodeCurvedSectionInput) As Boolean
        Dim result As Boolean
        Dim myAppendedSectionData As OnePointAppendedContinuousCurvedSectionData = New OnePointAppendedContinuousCurvedSectionData(mySingleNodeCurvedSectionInput.Point)
        ' VB's And does not short-circuit, so the overruled chain is extended even when the first
        ' append fails; the result is True only if both succeed.
        result = Me.CenterLine.AppendiTratto(myAppendedSectionData) And Me.OverruledCenterLine.AppendiTratto(myAppendedSectionData)
        Me.LocalDimensionList.Update()
        Return result
    End Function

    Public Function BuildMe(ByVal myAngleRadiusCurvedSectionInput As AngleRadiusCurvedSectionInput) As Boolean
        Dim result As Boolean
        Dim mySectionData As AngleRadiusAppendedContinuousCurvedSectionData = New AngleRadiusAppendedContinuousCurvedSectionData(myAngleRadiusCurvedSectionInput.Raggio, myAngleRadiusCurvedSectionInput.SignedAngle)
        result = Me.CenterLine.AppendiTratto(mySectionData) And Me.OverruledCenterLine.AppendiTratto(mySectionData)
        Me.LocalDimensionList.Update()
        Return result
    End Function

    ''' <summary>
    ''' Appends a straight leg to the new node. After an arc, the leg runs along the arc's end
    ''' tangent; after a straight, the corner is replaced by a bend of the option bending radius.
    ''' Returns False and changes nothing when the node cannot be reached that way.
    ''' </summary>
    Public Function BuildMe(ByVal myNodeInput As NodeInput) As Boolean
        Dim result As Boolean
        Dim newNodePoint3d As Point3d = myNodeInput.Point
        Dim bendingRadius_ud As Double = Options.Current.Rebar.BendingRadius_ud(Me.Diameter_ud)
        Dim myTrattoCorrente As Section = Me.CenterLine(Me.CenterLine.Count - 1)
        Dim myOverruledTrattoCorrente As Section = Me.OverruledCenterLine(Me.OverruledCenterLine.Count - 1)

        ' The last section's end point and unit end tangent are taken from CenterLine; for an arc
        ' end, both chains end at the same point.
        Dim currentPoint As Point3d = myTrattoCorrente.PointFinal
        Dim currentOrientation As Vector3d = myTrattoCorrente.TangenteFinal.GetNormal
        If TypeOf (myTrattoCorrente) Is CurvedSection Then

            ' The leg length is the projection of the vector to the node onto the tangent: ending
            ' at (0,0) with tangent (1,0), a node at (5,3) gives a 5-unit straight to (5,0), and
            ' the sideways 3 is dropped.
            Dim projectionOntoTangent As Double = currentOrientation.DotProduct(currentPoint.GetVectorTo(newNodePoint3d))

            If projectionOntoTangent <= 0 Then Return False
            Dim mySectionData As AppendedContinuousStraightSectionData = New AppendedContinuousStraightSectionData(projectionOntoTangent)
            result = Me.CenterLine.AppendiTratto(mySectionData) And Me.OverruledCenterLine.AppendiTratto(mySectionData)

        ElseIf TypeOf (myTrattoCorrente) Is StraightSection Then
            Dim MyOldStartingPoint As Point3d = myTrattoCorrente.PointInitial
            Dim overruledOldStartingPoint As Point3d = myOverruledTrattoCorrente.PointInitial

            ' A node in line with the current straight makes no bend, so nothing is appended.
            If Utility.Sono3PuntiAllineati(MyOldStartingPoint, currentPoint, newNodePoint3d) = True Then Return False

            Dim nextOrientation As Vector3d = currentPoint.GetVectorTo(newNodePoint3d).GetNormal
            Dim signedAngle_rad As Double = Utility.SignedAngleFromVaToVb(currentOrientation, nextOrientation)

            Dim lunghezzaTrattoCorrenteOverruled = myOverruledTrattoCorrente.Lunghezza
            Dim remainingLength = currentPoint.DistanceTo(newNodePoint3d)
            ' Trim is how far the corner is pulled back along each leg to fit the bend; Utility
            ' derives it from the turn angle and the radius.
            Dim trim = Utility.GetBulgeDistanceForAngle(signedAngle_rad, bendingRadius_ud)
            ' The bend must fit within both the current leg as already shortened in the overruled
            ' chain and the new leg; otherwise the call returns False before any change.
            If trim >= lunghezzaTrattoCorrenteOverruled Or trim >= remainingLength Then
                Return False

            End If

            ' The new end of the current straight lies trim units back from the corner along the
            ' current tangent.
            Dim newCurrentPoint = currentPoint - trim * currentOrientation
            result = True

            ' Only a non-overruling bar gets the shortened leg and arc in CenterLine; an
            ' overruling bar keeps the sharp node there so the stored polyline passes through the
            ' picked points.
            If Me.IsOverruling = False Then
                Me.CenterLine.RemoveLast()
                Dim correctedTrattoCorrente = New StraightSection(MyOldStartingPoint, newCurrentPoint)
                Me.CenterLine.Add(correctedTrattoCorrente)
                Dim angleRadiuscurvedSectionData = New AngleRadiusAppendedContinuousCurvedSectionData(bendingRadius_ud, signedAngle_rad)
                result = result And Me.CenterLine.AppendiTratto(angleRadiuscurvedSectionData)
            End If
            ' The overruled chain always carries the shortened leg and the arc, keeping its
            ' lengths correct for the next trim check.
            Me.OverruledCenterLine.RemoveLast()
            Dim correctedTrattoCorrenteOverruled = New StraightSection(overruledOldStartingPoint, newCurrentPoint)
            Me.OverruledCenterLine.Add(correctedTrattoCorrenteOverruled)

            Dim mySectionDataOverruledCurveSection = New AngleRadiusAppendedContinuousCurvedSectionData(bendingRadius_ud, signedAngle_rad)
            result = result And Me.OverruledCenterLine.AppendiTratto(mySectionDataOverruledCurveSection)
            ' The new leg ends exactly at the node; it is appended to both chains.
            Dim mySectionData As AppendedDiscontinuousStraightSectionData = New AppendedDiscontinuousStraightSectionData(newNodePoint3d)
            result = result And Me.CenterLine.AppendiTratto(mySectionData) And Me.OverruledCenterLine.AppendiTratto(mySectionData)
        End If
        ' Dimensions are refreshed after every successful path, including one where an append
        ' inside it failed.
        Me.LocalDimensionList.Update()
        Return result
    End Function

    ''' <summary>
    ''' Adds one vertex at the given index, offset sideways by offsetSinistroIn and with the given
    ''' width. Only curved sections carry a bulge: on their initial point when walking forward, and
    ''' negated on their final point when walking backward.
    ''' </summary>
    Private Sub AppendiVertice(ByVal trattoIn As Section, ByVal SectionPointIn As SectionPoint, ByVal polylineIn As Polyline, ByVal indiceIn As Integer, ByVal spessoreIn As Double, Optional ByVal offsetSinistroIn As Double = 0.0, Optional ByVal versoIn As Verso = Verso.Dritto)
        If TypeOf (trattoIn) Is StraightSection Then
            Dim trattoDritto As StraightSection = DirectCast(trattoIn, StraightSection)
            Dim myVertice = OffsetVertice(trattoDritto, SectionPointIn, offsetSinistroIn)
            polylineIn.AddVertexAt(indiceIn, Utility.To2d(myVertice), 0.0, spessoreIn, spessoreIn)
        ElseIf TypeOf (trattoIn) Is CurvedSection Then
            Dim trattoCurvo As CurvedSection = DirectCast(trattoIn, CurvedSection)
            Dim myVertice = OffsetVertice(trattoCurvo, SectionPointIn, offsetSinistroIn)
            Dim bulge As Double = 0.0
            ' Any other combination gets bulge 0, such as the final point of an arc walking
            ' forward, where the next section's vertex takes over.
            If SectionPointIn = SectionPoint.Initial And versoIn = Verso.Dritto Then
                bulge = BulgeDelTratto(trattoCurvo)
            ElseIf SectionPointIn = SectionPoint.Final And versoIn = Verso.Rovescio Then
                bulge = -1 * BulgeDelTratto(trattoCurvo)
            End If
            polylineIn.AddVertexAt(indiceIn, Utility.To2d(myVertice), bulge, spessoreIn, spessoreIn)
        End If
    End Sub

    ''' <summary>
    ''' A straight section's direction is the same along its whole length, so the initial tangent
    ''' gives the offset direction at either end.
    ''' </summary>
    Private Function OffsetVertice(ByVal trattoDrittoIn As StraightSection, ByVal SectionPointIn As SectionPoint, ByVal offsetSinistro As Double) As Point3d
        Dim offsetPoint As Point3d
        Dim normTangente As Vector3d = trattoDrittoIn.TangenteInitial
        normTangente = normTangente.GetNormal
        Dim offsetOrientation As Vector3d = normTangente.GetPerpendicularVector
        If SectionPointIn = SectionPoint.Initial Then
            offsetPoint = trattoDrittoIn.PointInitial + offsetSinistro * offsetOrientation
        ElseIf SectionPointIn = SectionPoint.Final Then
            offsetPoint = trattoDrittoIn.PointFinal + offsetSinistro * offsetOrientation
        End If
        Return offsetPoint
    End Function

    ''' <summary>
    ''' An arc's tangent changes along it, so each end is offset perpendicular to its own tangent to
    ''' keep the outline parallel to the arc.
    ''' </summary>
    Private Function OffsetVertice(ByVal trattoCurvoIn As CurvedSection, ByVal SectionPointIn As SectionPoint, ByVal offsetSinistro As Double) As Point3d
        Dim offsetPoint As Point3d
        Dim normalTangente As Vector3d
        If SectionPointIn = SectionPoint.Initial Then
            normalTangente = trattoCurvoIn.TangenteInitial
            normalTangente = normalTangente.GetNormal
            Dim offsetOrientation As Vector3d = normalTangente.GetPerpendicularVector
            offsetPoint = trattoCurvoIn.PointInitial + offsetSinistro * offsetOrientation
        ElseIf SectionPointIn = SectionPoint.Final Then
            normalTangente = trattoCurvoIn.TangenteFinal
            normalTangente = normalTangente.GetNormal
            Dim offsetOrientation As Vector3d = normalTangente.GetPerpendicularVector
            offsetPoint = trattoCurvoIn.PointFinal + offsetSinistro * offsetOrientation
        End If
        Return offsetPoint
    End Function

    ''' <summary>
    ''' The polyline bulge comes from the arc's signed deviation angle, so the sign of the bulge
    ''' follows the bend direction.
    ''' </summary>
    Private Function BulgeDelTratto(ByVal trattoCurvoIn As CurvedSection) As Double
        Return Utility.GetBulgeForAngle(trattoCurvoIn.AngoloDiDeviazioneConSegno)
    End Function

    ''' <summary>
    ''' Rebuilds a non-overruling bar from a polyline with rebar xdata: the first segment becomes
    ''' the first section, and each later vertex is replayed through BuildMe.
    ''' </summary>
    Public Shared Function GetRebar(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myRawPolyline As Polyline) As Rebar
        ' GetPoint3dAt(1) below requires at least two vertices.
        Dim vertexCount As Integer = myRawPolyline.NumberOfVertices
        Dim mySection As Section
        Dim point0 As Point3d = myRawPolyline.GetPoint3dAt(0)
        Dim point1 As Point3d = myRawPolyline.GetPoint3dAt(1)
        ' Coincident first points or a zero bulge give a straight first section; otherwise an arc
        ' through the segment's midpoint is used.
        If (point0.Equals(point1)) Or myRawPolyline.GetBulgeAt(0) = 0 Then
            mySection = New StraightSection(point0, point1)


        Else

            Dim myPoint As Point3d = Utility.MidPointOnArc(myRawPolyline.GetArcSegmentAt(0))
            mySection = New CurvedSection(point0, myPoint, point1)

        End If
        Dim myRebarXdataRebar = New XdataRebar
        myRebarXdataRebar.Read(myRawPolyline)

        Dim diameter_ud As Double = myRebarXdataRebar.Diameter_ud
        Dim modality As Rebar.Modality = myRebarXdataRebar.Modality
        Dim includeLocalDimensions As Boolean = myRebarXdataRebar.IncludeLocalDimensions
        Dim scale As Double = myRebarXdataRebar.Scale
        Dim direction As Vector3d = myRebarXdataRebar.Direction
        Dim hideData = New HideData(myRebarXdataRebar.Hide45, myRebarXdataRebar.Hide90, myRebarXdataRebar.Hide135)
        ' isOverruling is passed as False, so replaying the nodes through BuildMe below inserts
        ' bends at the straight-to-straight corners.
        Dim newRebar As Rebar = New Rebar(myDatabase, mySection, direction, diameter_ud, False, modality, scale, hideData) With _
            {.IncludeLocalDimensions = includeLocalDimensions,
            .Direction = direction,
            .SpecialEnd1Type = myRebarXdataRebar.SpecialEnd1Type,
            .SpecialEnd2Type = myRebarXdataRebar.SpecialEnd2Type}
        If vertexCount > 2 Then
            ' Vertex i is reached through segment i-1, whose bulge chooses between a straight node
            ' and a continuing arc; BuildMe results are not checked, so a rejected node is
            ' skipped.
            For i = 2 To vertexCount - 1

                If myRawPolyline.GetBulgeAt(i - 1) = 0 Then
                    newRebar.BuildMe(New NodeInput(myRawPolyline.GetPoint3dAt(i)))
                Else
                    newRebar.BuildMe(New SingleNodeCurvedSectionInput(myRawPolyline.GetPoint3dAt(i)))
                End If
            Next
        End If
        Return newRebar
    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown handle, an invalid, erased or null id, an object that is not
    ''' a polyline, or a polyline without rebar xdata.
    ''' </summary>
    Public Shared Function TryToGetRebarFromHandle(ByVal myDatabase As Autodesk.AutoCAD.DatabaseServices.Database, ByVal myHandle As Handle) As Rebar
        Dim myObjectId As ObjectId
        If myDatabase.TryGetObjectId(myHandle, myObjectId) Then
            ' These checks run before a transaction is started, so a stale handle never opens an
            ' object.
            If myObjectId.IsValid = True And myObjectId.IsErased = False And myObjectId.IsNull = False Then
                Using myTransaction As Transaction = myDatabase.TransactionManager.StartTransaction
                    Dim myDBObject As DBObject = myObjectId.GetObject(OpenMode.ForRead)
                    If TypeOf (myDBObject) Is Polyline Then
                        Dim myPolyline As Polyline = DirectCast(myDBObject, Polyline)
                        If XdataRebar.ContainsRebarXData(myPolyline) Then
                            ' The bar is read while the transaction still holds the polyline open.
                            Dim myRebar As Rebar = Rebar.GetRebar(myDatabase, myPolyline)
                            myTransaction.Commit()
                            Return myRebar
                        Else
                            myTransaction.Commit()
                            Return Nothing
                        End If
                    Else
                        myTransaction.Commit()
                        Return Nothing
                    End If
                End Using
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Appends one handle to the linked-handle list stored in a rebar polyline's xdata and writes
    ''' the list back. Returns False for an unknown or erased handle, a non-polyline, or missing
    ''' xdata; the same handle is not checked for duplicates before it is added.
    ''' </summary>
    Public Shared Function TryAddLinkedHandleToRebar(db As Autodesk.AutoCAD.DatabaseServices.Database, rebarHandle As Handle, objectToLinkHandle As Autodesk.AutoCAD.DatabaseServices.Handle) As Boolean
        Dim myObjectId As ObjectId
        If db.TryGetObjectId(rebarHandle, myObjectId) Then
            If myObjectId.IsErased Then Return False
            Using myTransaction As Transaction = db.TransactionManager.StartTransaction
                Dim myDBObject As DBObject = myObjectId.GetObject(OpenMode.ForRead)
                If TypeOf (myDBObject) Is Polyline Then
                    Dim myPolyline As Polyline = DirectCast(myDBObject, Polyline)
                    If XdataRebar.ContainsRebarXData(myPolyline) Then
                        Dim myXdataRebar As New XdataRebar
                        myXdataRebar.Read(myPolyline)
                        ' The list comes from the stored xdata, not from any in-memory Rebar, so
                        ' loaded Rebar objects do not see the new handle.
                        myXdataRebar.LinkedHandles.Add(objectToLinkHandle)
                        myXdataRebar.Write(db, myPolyline.Id)
                        myTransaction.Commit()
                        Return True
                    Else
                        myTransaction.Commit()
                        Return False
                    End If
                Else
                    myTransaction.Commit()
                    Return False
                End If
            End Using
        Else
            Return False
        End If
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti
#End Region


    ''' <summary>
    ''' Disposes the dimension list and the cached polyline only when called from Dispose(); the
    ''' polyline is disposed only if Polyline was ever built.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                mLocalDimensionList.Dispose()
                If IsNothing(mPolyline) = False Then mPolyline.Dispose()
            End If
        End If
        ' Marked disposed on either path, so a second call does nothing.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura nel metodo Dispose(disposing As Boolean).
        Me.Dispose(True)
        ' No finalizer is declared in this class, so suppressing finalization only affects derived
        ' types that add one.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
