''' <summary>
''' Keeps process-wide shared values in millimetres, plus a bar count and a selected tab index, with
''' no instances needed. Every setter except ConcreteCover_mm replaces zero or negative input with a
''' fixed default, such as 20 for the rebar diameter, 200 for spacing or 5 bars. Every getter
''' substitutes the same default while the stored value is not positive, so a never-set value reads
''' as its default. ConcreteCover_mm instead clamps negative input to 0, but its getter reports 30
''' for a stored 0, so setting 0 reads back as 30. FormOptionsSelectedTabIndex is stored unchecked.
''' </summary>
Public Class Last

    Private Shared mRebarDiameter_mm, mStirrupDiameter_mm, mConcreteCover_mm, mCrosstieDiameter_mm, mHookedDiameter1_mm, mHookedDiameter2_mm, mChairDiameter_mm, mChairFeetLength_mm, mChairBodyHeigth_mm, mChairBodyWidth_mm, mSpacing_mm As Double
    Private Shared m_NumberOfBars As Integer

    Public Shared Property RebarDiameter_mm As Double
        Get
            If mRebarDiameter_mm <= 0 Then
                RebarDiameter_mm = 20
            Else
                RebarDiameter_mm = mRebarDiameter_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mRebarDiameter_mm = 20
            Else
                mRebarDiameter_mm = value
            End If
        End Set
    End Property

    Public Shared Property StirrupDiameter_mm As Double
        Get
            If mStirrupDiameter_mm <= 0 Then
                StirrupDiameter_mm = 10
            Else
                StirrupDiameter_mm = mStirrupDiameter_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mStirrupDiameter_mm = 10
            Else
                mStirrupDiameter_mm = value
            End If
        End Set
    End Property

    Public Shared Property ConcreteCover_mm As Double
        Get
            If mConcreteCover_mm <= 0 Then
                ConcreteCover_mm = 30
            Else
                ConcreteCover_mm = mConcreteCover_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value < 0 Then
                mConcreteCover_mm = 0
            Else
                mConcreteCover_mm = value
            End If
        End Set
    End Property

    Public Shared Property CrosstieDiameter_mm As Double
        Get
            If mCrosstieDiameter_mm <= 0 Then
                CrosstieDiameter_mm = 10
            Else
                CrosstieDiameter_mm = mCrosstieDiameter_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mCrosstieDiameter_mm = 10
            Else
                mCrosstieDiameter_mm = value
            End If
        End Set
    End Property

    Public Shared Property HookedDiameter1_mm As Double
        Get
            If mHookedDiameter1_mm <= 0 Then
                HookedDiameter1_mm = 20
            Else
                HookedDiameter1_mm = mHookedDiameter1_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mHookedDiameter1_mm = 20
            Else
                mHookedDiameter1_mm = value
            End If
        End Set
    End Property

    Public Shared Property HookedDiameter2_mm As Double
        Get
            If mHookedDiameter2_mm <= 0 Then
                HookedDiameter2_mm = 20
            Else
                HookedDiameter2_mm = mHookedDiameter2_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mHookedDiameter2_mm = 20
            Else
                mHookedDiameter2_mm = value
            End If
        End Set
    End Property

    Public Shared Property ChairDiameter_mm As Double
        Get
            If mChairDiameter_mm <= 0 Then
                ChairDiameter_mm = 20
            Else
                ChairDiameter_mm = mChairDiameter_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mChairDiameter_mm = 20
            Else
                mChairDiameter_mm = value
            End If
        End Set
    End Property

    Public Shared Property ChairFeetLength_mm As Double
        Get
            If mChairFeetLength_mm <= 0 Then
                ChairFeetLength_mm = 400
            Else
                ChairFeetLength_mm = mChairFeetLength_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mChairFeetLength_mm = 400
            Else
                mChairFeetLength_mm = value
            End If
        End Set
    End Property

    Public Shared Property ChairBodyHeigth_mm As Double
        Get
            If mChairBodyHeigth_mm <= 0 Then
                ChairBodyHeigth_mm = 1000
            Else
                ChairBodyHeigth_mm = mChairBodyHeigth_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mChairBodyHeigth_mm = 1000
            Else
                mChairBodyHeigth_mm = value
            End If
        End Set
    End Property

    Public Shared Property ChairBodyWidth_mm As Double
        Get
            If mChairBodyWidth_mm <= 0 Then
                ChairBodyWidth_mm = 500
            Else
                ChairBodyWidth_mm = mChairBodyWidth_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mChairBodyWidth_mm = 500
            Else
                mChairBodyWidth_mm = value
            End If
        End Set
    End Property

    Public Shared Property Spacing_mm As Double
        Get
            If mSpacing_mm <= 0 Then
                Spacing_mm = 200
            Else
                Spacing_mm = mSpacing_mm
            End If
        End Get
        Set(ByVal value As Double)
            If value <= 0 Then
                mSpacing_mm = 200
            Else
                mSpacing_mm = value
            End If
        End Set
    End Property

    Public Shared Property NumberOfBars As Integer
        Get
            If m_NumberOfBars <= 0 Then
                NumberOfBars = 5
            Else
                NumberOfBars = m_NumberOfBars
            End If
        End Get
        Set(ByVal value As Integer)
            If value <= 0 Then
                m_NumberOfBars = 5
            Else
                m_NumberOfBars = value
            End If
        End Set
    End Property


    Private Shared mFormOptionsSelectedTabIndex As Integer

    Public Shared Property FormOptionsSelectedTabIndex As Integer
        Get
            Return mFormOptionsSelectedTabIndex
        End Get
        Set(ByVal value As Integer)
            mFormOptionsSelectedTabIndex = value
        End Set
    End Property
End Class
