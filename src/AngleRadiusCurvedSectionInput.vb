''' <summary>
''' Holds a signed angle and a radius as an Input; both are fixed by the constructor and only read
''' afterwards, with no range or unit checks.
''' </summary>
Public Class AngleRadiusCurvedSectionInput
    Inherits Input

    Private mSignedAngolo As Double
    Public ReadOnly Property SignedAngle As Double
        Get
            Return mSignedAngolo
        End Get
    End Property

    Private mRaggio As Double
    Public ReadOnly Property Raggio As Double
        Get
            Return mRaggio
        End Get
    End Property

    Public Sub New(signedAngle As Double, radius As Double)
        mSignedAngolo = signedAngle
        mRaggio = radius
    End Sub
End Class
