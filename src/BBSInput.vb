''' <summary>
'''     BBSInput object
''' </summary>
Public Class BBSInput

#Region "Properties"
    Private mRebar1 As Rebar

    ''' <summary>
    '''     First rebar of the input
    ''' </summary>
    Public ReadOnly Property Rebar1() As Rebar
        Get
            Return mRebar1
        End Get
    End Property

    Private mRebar2 As Rebar

    ''' <summary>
    '''     Second rebar of the input, only set for a variable mark
    ''' </summary>
    Public ReadOnly Property Rebar2() As Rebar
        Get
            Return mRebar2
        End Get
    End Property

    Private mMark As Mark

    ''' <summary>
    '''     Mark of the input
    ''' </summary>
    Public ReadOnly Property Mark() As Mark
        Get
            Return mMark
        End Get
    End Property

    Private mIsVariable As Boolean

    ''' <summary>
    '''     True when the input holds two rebars of a variable mark
    ''' </summary>
    Public ReadOnly Property IsVariable() As Boolean
        Get
            Return mIsVariable
        End Get
    End Property
#End Region

#Region "Constructors"
    'Initializing a Bar bending scedule input with 1 Rebar and its Mark
    Friend Sub New(ByVal myRebar As Rebar, ByVal myMark As Mark)
        ' A single rebar always gives a non-variable input.
        Me.New(myRebar, Nothing, myMark)
    End Sub

    'Initializing a Bar bending scedule input with 1 or 2 Rebar and their respective Mark
    Friend Sub New(ByVal myRebar1 As Rebar, ByVal myRebar2 As Rebar, ByVal myMark As Mark)
        ' An input is variable only when the mark is variable and a second rebar is supplied.
        ' Otherwise the second rebar is dropped. myMark is always read, so it must not be Nothing.
        If myMark.IsVariable And myRebar2 IsNot Nothing Then
            mIsVariable = True
            mRebar1 = myRebar1
            mRebar2 = myRebar2
            mMark = myMark
        Else
            mIsVariable = False
            mRebar1 = myRebar1
            mRebar2 = Nothing
            mMark = myMark
        End If

    End Sub


#End Region

End Class
