' Builds one LocalDimension for each section of a rebar's overruled centerline and keeps those
' that report valid, choosing for each whether it shows length, angle, radius or nothing. The text
' entity of every kept dimension is also added to a shared DBObjectCollection, so callers can
' rotate, scale or copy all labels as one group. Factor, Digits and UnitarOffset are pushed into
' the existing dimensions, while a new text height makes Update rebuild them all. Update disposes
' and clears the old dimensions before creating new ones, and Dispose releases both the dimensions
' and the collection.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD

Public Class LocalDimensionList
    Inherits CollectionBase
    Implements IDisposable

    Private mRebar As Rebar
    Private mFactor As Double
    Private mDigits As Integer
    Private mTextHeight_ud As Double
    Private mTextStyleId As ObjectId
    Private mUnitarOffset As Double
    ''' <summary>
    ''' Holds exactly one text per dimension in List, added in the same order, and is cleared
    ''' together with List in Update.
    ''' </summary>
    Private mDBObjectCollection As DBObjectCollection
    Private mIsValid As Boolean
    Private mHide As HideData
    ''' <summary>
    ''' Nothing shown sets this flag to True, so SumOfDimensionValues recomputes the sum on every
    ''' read.
    ''' </summary>
    Private sumOfDimensionValuesisSet As Boolean
    Private mSumOfDimensionValues As Double

    Public ReadOnly Property Rebar As Rebar
        Get
            Return mRebar
        End Get
    End Property

    Public ReadOnly Property Direction As Geometry.Vector3d
        Get
            ' A Vector3d compared with Nothing is tested against the zero vector, so a rebar
            ' without a direction falls back to the working database's UCS X axis.
            If Rebar.Direction = Nothing Then
                Return HostApplicationServices.WorkingDatabase.Ucsxdir
            Else
                Return Rebar.Direction
            End If
        End Get
    End Property

    Public Property Factor As Double
        Get
            Return mFactor
        End Get
        Set(value As Double)
            mFactor = value
            ' Only existing dimensions are updated; nothing is rebuilt, so the text objects keep
            ' their place in the collection.
            For Each localDimenstion As LocalDimension In List
                localDimenstion.Factor = value
            Next
        End Set
    End Property

    Public Property Digits As Integer
        Get
            Return mDigits
        End Get
        Set(value As Integer)
            mDigits = value
            For Each localDimenstion As LocalDimension In List
                localDimenstion.Digits = value
            Next
        End Set
    End Property


    Public Property TextHeight_ud As Double
        Get
            Return mTextHeight_ud
        End Get
        Set(value As Double)
            mTextHeight_ud = value
            ' Text height is passed to each LocalDimension only when it is built, so a new height
            ' needs a full rebuild.
            Update()
        End Set
    End Property

    Public Property TextStyleId As ObjectId
        Get
            Return mTextStyleId
        End Get
        Set(value As ObjectId)
            ' An invalid id is ignored and the previous style stays.
            If value.IsValid Then
                mTextStyleId = value
                ' The collection holds only the DBText objects added in Update, so the cast here
                ' holds for every element.
                For Each t As DBText In mDBObjectCollection
                    t.TextStyleId = value
                Next
            End If
        End Set
    End Property

    Public Property UnitarOffset As Double
        Get
            Return mUnitarOffset
        End Get
        Set(value As Double)
            mUnitarOffset = value
            For Each localDimension As LocalDimension In List
                localDimension.UnitarOffset = value
            Next
        End Set
    End Property


    Public ReadOnly Property DBObjectCollection As DBObjectCollection
        Get
            Return mDBObjectCollection
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return mIsValid
        End Get
    End Property

    Public ReadOnly Property Hide As HideData
        Get
            Return mHide
        End Get
    End Property

    Public ReadOnly Property SumOfDimensionValues As Double
        Get
            If Not sumOfDimensionValuesisSet Then
                Dim number As Double = 0
                For Each localDimension As LocalDimension In List
                    ' Only dimensions that show a length count; AngleOnly and Hide sections add
                    ' nothing. For example, straight sections of 100 and 200 with an angle-only
                    ' bend between them give 300.
                    If localDimension.ViewMode = LocalDimension.ViewModality.LengthOnly Or localDimension.ViewMode = LocalDimension.ViewModality.LengthAngleRadius Then
                        number += localDimension.Value
                    End If
                Next
                mSumOfDimensionValues = number
            End If
            Return mSumOfDimensionValues
        End Get
    End Property


    ' This class creates a localdimension list. Each localdimension refers to a section of the mRebar.
    ' The class also instantiates a mDBObjectCollection. Each text DBObject in the list is added to this collection,
    ' and we can use this collection as ine single entity.
    Public Sub New(myRebar As Rebar, factor As Double, digits As Integer, textHeight_ud As Double, TextStyleId As ObjectId, unitarOffset As Double, hideData As HideData)

        mRebar = myRebar
        mFactor = factor
        mDigits = digits
        mTextHeight_ud = textHeight_ud
        mTextStyleId = TextStyleId
        mUnitarOffset = unitarOffset

        mDBObjectCollection = New DBObjectCollection()
        mHide = hideData

        ' A missing or empty centerline leaves the list empty and IsValid False, and Update is
        ' never run.
        If mRebar.OverruledCenterLine Is Nothing Then
            mIsValid = False
            Exit Sub
        End If
        If mRebar.OverruledCenterLine.Count = 0 Then
            mIsValid = False
            Exit Sub
        End If
        Update()

    End Sub

    Public Sub Update()

        ' Updates the communicative modality of the sections forming the centerline
        ' and the list of local dimensions

        ' A rebar without an overruled centerline has no dimensions, and the list stays as it is.
        If mRebar.OverruledCenterLine Is Nothing Then Exit Sub

        ' Dispose of the electements of the list
        For Each ld As LocalDimension In List
            ' The list owns its dimensions, so they are disposed before the references are dropped
            ' by Clear.
            ld.Dispose()
        Next

        ' Clears the list
        List.Clear()

        ' clears the DBObjectCollection
        mDBObjectCollection.Clear()

        ' Creates a new set of the electements

        For t1 As Integer = 0 To mRebar.OverruledCenterLine.Count - 1
            Dim mySection As Section = mRebar.OverruledCenterLine(t1)
            Dim vm As LocalDimension.ViewModality
            If TypeOf mySection Is CurvedSection Then
                Dim mySectionL As CurvedSection = mySection
                'Calculates the propert phrase modality
                If mySectionL.Arco3d.Radius >= Constants.toleranceRAL * Options.Current.Rebar.BendingRadius_ud(mRebar.Diameter_ud) Then
                    vm = zalranex.AutoRebar.LocalDimension.ViewModality.LengthAngleRadius
                Else
                    'In case of a curve the calculated phrase modlity depends on the parameters passed to the options
                    Dim alpha As Double = Math.Abs(mySectionL.AngoloDiDeviazioneConSegno)
                    ' The deviation is taken in absolute value, so -π/2 and π/2 both match 90°.
                    ' Only 45°, 90° and 135°, within tolerance, can be hidden through the HideData
                    ' flags; any other bend angle is always shown.
                    If Utility.AreEquals(alpha, Math.PI / 4, Constants.tolerance_rad) Then
                        If mHide.Hide45 Then
                            vm = zalranex.AutoRebar.LocalDimension.ViewModality.Hide
                        Else
                            vm = zalranex.AutoRebar.LocalDimension.ViewModality.AngleOnly
                        End If
                    ElseIf Utility.AreEquals(alpha, Math.PI / 2, Constants.tolerance_rad) Then
                        If mHide.Hide90 Then
                            vm = zalranex.AutoRebar.LocalDimension.ViewModality.Hide
                        Else
                            vm = zalranex.AutoRebar.LocalDimension.ViewModality.AngleOnly
                        End If
                    ElseIf Utility.AreEquals(alpha, 3 * (Math.PI / 4), Constants.tolerance_rad) Then
                        If mHide.Hide135 Then
                            vm = zalranex.AutoRebar.LocalDimension.ViewModality.Hide
                        Else
                            vm = zalranex.AutoRebar.LocalDimension.ViewModality.AngleOnly
                        End If
                    Else
                        vm = zalranex.AutoRebar.LocalDimension.ViewModality.AngleOnly
                    End If
                End If

            ElseIf TypeOf mySection Is StraightSection Then
                ' Straight sections always show their length only, whatever the HideData flags
                ' say.
                vm = zalranex.AutoRebar.LocalDimension.ViewModality.LengthOnly
            End If

            ' Each dimension gets the whole centerline plus the index t1, so it can look at its
            ' neighbours, along with the list's current settings and the modality chosen above.
            Dim ld1 As New LocalDimension(mRebar.OverruledCenterLine, Direction, t1, mRebar.Diameter_ud, mRebar.CurrentModality, mFactor, mDigits, mTextHeight_ud, mTextStyleId, mUnitarOffset, vm)
            If ld1.IsValid Then
                ' An invalid dimension is skipped, so List can hold fewer items than the
                ' centerline has sections.
                List.Add(ld1)
                mDBObjectCollection.Add(ld1.Text)
            End If

        Next
        ' This is set even when no dimension turned out valid.
        mIsValid = True

    End Sub


#Region "IDisposable Support"

    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes repeated Dispose calls harmless; managed objects are released only when
        ' disposing is True.
        If Not Me.disposedValue Then
            If disposing Then
                For Each localDimension As LocalDimension In List
                    localDimension.Dispose()
                Next
                mDBObjectCollection.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' Questo codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
