''' <summary>
''' Holds three independent Boolean flags, Hide45, Hide90 and Hide135, behind plain properties with
''' no validation. The parameterless constructor copies their values from
''' Options.Defaults.LocalDimension when the instance is built, so later changes to those defaults
''' do not reach existing instances. The other constructor takes all three values explicitly.
''' </summary>
Public Class HideData
    Private _Hide45 As Boolean
    Public Property Hide45 As Boolean
        Get
            Return _Hide45
        End Get
        Set(value As Boolean)
            _Hide45 = value
        End Set
    End Property

    Private _Hide90 As Boolean
    Public Property Hide90 As Boolean
        Get
            Return _Hide90
        End Get
        Set(value As Boolean)
            _Hide90 = value
        End Set
    End Property

    Private _Hide135 As Boolean
    Public Property Hide135 As Boolean
        Get
            Return _Hide135
        End Get
        Set(value As Boolean)
            _Hide135 = value
        End Set
    End Property

    Friend Sub New()
        Hide45 = Options.Defaults.LocalDimension.Hide45
        Hide90 = Options.Defaults.LocalDimension.Hide90
        Hide135 = Options.Defaults.LocalDimension.Hide135
    End Sub

    Friend Sub New(hide45 As Boolean, hide90 As Boolean, hide135 As Boolean)
        Me.Hide45 = hide45
        Me.Hide90 = hide90
        Me.Hide135 = hide135
    End Sub
End Class
