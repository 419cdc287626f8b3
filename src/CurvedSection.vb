Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Bar piece along a circular arc. Zero radius or zero angle stores no arc, and mArco3d stays
''' Nothing: the piece then has no length and runs along its start tangent.
''' </summary>
Public Class CurvedSection
    Inherits Section

    Private mArco3d As CircularArc3d
    Private mStartTangent As Vector3d
    Public Overrides ReadOnly Property PointInitial As Point3d
        Get
            Return mArco3d.StartPoint
        End Get
    End Property
    Public Overrides ReadOnly Property PointFinal As Point3d
        Get
            Return mArco3d.EndPoint
        End Get
    End Property
    Public Overrides ReadOnly Property TangenteInitial As Vector3d
        Get
            ' With no radius, or if the tangent lookup throws, the unit chord from start to end is
            ' used instead. With no arc, the start tangent.
            If mArco3d Is Nothing Then Return mStartTangent.GetNormal
            If mArco3d.Radius > 0 Then
                Try
                    Return mArco3d.GetTangent(PointInitial).Direction
                Catch ex As Exception
                    Return mArco3d.StartPoint.GetVectorTo(mArco3d.EndPoint).GetNormal
                End Try
            Else
                Return mArco3d.StartPoint.GetVectorTo(mArco3d.EndPoint).GetNormal
            End If
        End Get
    End Property
    Public Overrides ReadOnly Property TangenteFinal As Vector3d
        Get
            If mArco3d Is Nothing Then Return mStartTangent.GetNormal
            If mArco3d.Radius > 0 Then
                Try
                    Return mArco3d.GetTangent(PointFinal).Direction
                Catch ex As Exception
                    Return mArco3d.StartPoint.GetVectorTo(mArco3d.EndPoint).GetNormal
                End Try
            Else
                Return mArco3d.StartPoint.GetVectorTo(mArco3d.EndPoint).GetNormal
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Lunghezza As Double
        Get
            If mArco3d IsNot Nothing AndAlso mArco3d.Radius > 0 Then
                ' Radius 2 swept from 0 to π/2 gives a length of π ≈ 3.14.
                Return mArco3d.GetLength(Arco3d.StartAngle, Arco3d.EndAngle, 0)
            Else
                Return 0
            End If
        End Get
    End Property

    Public ReadOnly Property Arco3d As CircularArc3d
        Get
            Return mArco3d
        End Get
    End Property
    Public ReadOnly Property AngoloDiDeviazioneConSegno As Double
        Get
            ' Convert.ToInt32 rounds the dot product, giving +1 for a +Z normal and -1 for -Z. An
            ' arc built with signedAngle -π/2 returns -π/2 here.
            Dim sign = Convert.ToInt32((Arco3d.Normal.DotProduct(Vector3d.ZAxis)))
            With Arco3d
                Return sign * (.EndAngle - .StartAngle)
            End With
        End Get
    End Property

    ''' <summary>
    ''' A negative angle puts the centre on the other side and flips the normal to -Z. The arc
    ''' therefore always runs from 0 to |signedAngle|.
    ''' </summary>
    Public Sub New(startPoint As Point3d, startTangent As Vector3d, radius As Double, signedAngle As Double)
        If radius = 0 Or signedAngle = 0 Then
            mArco3d = Nothing
            mStartTangent = startTangent
            Exit Sub
        End If
        Dim lNormal = startTangent.GetPerpendicularVector
        Dim lDirectionSign = Math.Sign(signedAngle)
        Dim centerPoint3d = startPoint.Add(lNormal.MultiplyBy(lDirectionSign * radius))
        Dim normal1 = lDirectionSign * Vector3d.ZAxis
        ' Points from the centre back to startPoint, so angle 0 falls exactly on it.
        Dim refVector = lNormal.MultiplyBy(-lDirectionSign)
        Dim startAngle1 As Double = 0
        Dim EndAngle1 = lDirectionSign * signedAngle
        mArco3d = New CircularArc3d(centerPoint3d, normal1, refVector, radius, startAngle1, EndAngle1)
    End Sub
    Public Sub New(arco3d As CircularArc3d)
        mArco3d = arco3d
    End Sub
    Public Sub New(startPoint As Point3d, pointOnArc As Point3d, endPoint As Point3d)
        mArco3d = New CircularArc3d(startPoint, pointOnArc, endPoint)
    End Sub
    ''' <summary>
    ''' The arc leaving startPoint along startTangent and ending at endPoint. It turns through twice
    ''' the signed angle from the tangent to the chord, on half the chord over the sine of that
    ''' angle: a chord of 2 at 45° to the tangent gives a quarter circle of radius √2.
    ''' </summary>
    Public Sub New(startPoint As Point3d, startTangent As Vector3d, endPoint As Point3d)
        Me.New(startPoint, startTangent,
               startPoint.DistanceTo(endPoint) / (2 * Math.Abs(Math.Sin(Utility.SignedAngleFromVaToVb(startTangent, startPoint.GetVectorTo(endPoint))))),
               2 * Utility.SignedAngleFromVaToVb(startTangent, startPoint.GetVectorTo(endPoint)))
    End Sub
End Class
