' Keeps an ordered chain of Section objects, starting from the single section given to a public
' constructor. Each AppendiTratto overload reads the last section's final point, and for the
' continuous kinds also its final tangent, then adds a straight or curved section that starts
' there. An overload returns False and adds nothing when its input is degenerate. The append
' overloads and the end properties index the last or first element, so they need a non-empty list;
' the Friend parameterless constructor leaves the list empty until Add is called.
Imports Autodesk.AutoCAD.Geometry
Public Class CenterLine
    Inherits System.Collections.CollectionBase

    Friend Sub New()
    End Sub

    Public Sub New(ByVal datiPrimoTrattoDritto As InitialStraightSectionData)
        Dim firstSec As New StraightSection(datiPrimoTrattoDritto.Point1, datiPrimoTrattoDritto.Point2)
        List.Add(firstSec)
    End Sub

    Public Sub New(ByVal datiPrimoTrattoCurvo As InitialCurvedSectionData)
        Dim firstSec As New CurvedSection(datiPrimoTrattoCurvo.Point1, datiPrimoTrattoCurvo.Point2, datiPrimoTrattoCurvo.Point3)
        List.Add(firstSec)
    End Sub
    Public Sub New(ByVal tratto As Section)
        List.Add(tratto)
    End Sub

    Public Function AppendiTratto(datiTrattoDrittoContinuo As AppendedContinuousStraightSectionData) As Boolean
        Dim l As Double = datiTrattoDrittoContinuo.Length
        If l <= 0 Then Return False
        ' Me(Count - 1) throws on an empty chain.
        Dim LastTratto As Section = Me(Count - 1)
        Dim Pi As Point3d = LastTratto.PointFinal
        Dim tgi As Vector3d = LastTratto.TangenteFinal
        ' The tangent is normalised so Pf lies exactly l away. E.g. Pi (0,0,0), tangent (2,0,0)
        ' and l = 5 give Pf (5,0,0).
        Dim tgf As Vector3d = tgi.GetNormal
        Dim Pf As Point3d = Pi + l * tgf
        Dim tratto As New StraightSection(Pi, Pf)
        List.Add(tratto)
        Return True
    End Function

    Public Function AppendiTratto(datiTrattoCurvoContinuo As AngleRadiusAppendedContinuousCurvedSectionData) As Boolean
        Dim r As Double = datiTrattoCurvoContinuo.Radius
        Dim a As Double = datiTrattoCurvoContinuo.SignedAngle
        ' Refuses a non-positive radius, a zero angle or more than a full turn. E.g. a = 7 rad
        ' exceeds 6.283 and is refused, while exactly 2π passes.
        If r <= 0 Or a = 0 Or Math.Abs(a) > 2 * Math.PI Then Return False
        Dim LastTratto As Section = Me(Count - 1)
        Dim Pi As Point3d = LastTratto.PointFinal
        Dim tgi As Vector3d = LastTratto.TangenteFinal
        Dim tratto As New CurvedSection(Pi, tgi, r, a)
        List.Add(tratto)
        Return True
    End Function

    Public Function AppendiTratto(datiTrattoCurvoContinuo As OnePointAppendedContinuousCurvedSectionData) As Boolean
        Dim LastTratto As Section = Me(Count - 1)
        Dim Pi As Point3d = LastTratto.PointFinal
        Dim tgi As Vector3d = LastTratto.TangenteFinal
        Dim Pf As Point3d = datiTrattoCurvoContinuo.point
        If Utility.IsInLineaColTratto(LastTratto, Pf) Then Return False
        Dim tratto As New CurvedSection(Pi, tgi, Pf)
        List.Add(tratto)
        Return True
    End Function

    Public Function AppendiTratto(datiTrattoDrittoDiscontinuo As AppendedDiscontinuousStraightSectionData) As Boolean
        Dim Pi As Point3d = Me(Count - 1).PointFinal
        Dim Pf As Point3d = datiTrattoDrittoDiscontinuo.Point
        ' A zero-length straight is refused; IsEqualTo compares with the default tolerance, so
        ' nearly coincident points are refused too.
        If Pf.IsEqualTo(Pi) Then Return False
        Dim tratto As New StraightSection(Pi, Pf)
        List.Add(tratto)
        Return True
    End Function

    ''' <summary>
    ''' Only the start point is shared with the chain, so the direction may break at the join.
    ''' </summary>
    Public Function AppendiTratto(datiTrattoCurvoDiscontinuo As AppendedDiscontinuousCurvedSectionData) As Boolean
        Dim Pi As Point3d = Me(Count - 1).PointFinal
        Dim P1 As Point3d = datiTrattoCurvoDiscontinuo.Point1
        Dim P2 As Point3d = datiTrattoCurvoDiscontinuo.Point2
        If Utility.Sono3PuntiAllineati(Pi, P1, P2) Then Return False
        Dim tratto As New CurvedSection(Pi, P1, P2)
        List.Add(tratto)
        Return True
    End Function

    Default Public ReadOnly Property Item(ByVal index As Integer) As Section
        Get
            Return CType(List(index), Section)
        End Get
    End Property

    ''' <summary>
    ''' Appends without any of the checks or continuity the AppendiTratto overloads apply.
    ''' </summary>
    Protected Friend Function Add(ByVal tratto As Section) As Integer
        Return List.Add(tratto)
    End Function

    Public Sub Remove(ByVal trattoDaRimuovere As Section)
        List.Remove(trattoDaRimuovere)
    End Sub

    Public Sub RemoveAt(index As Integer)
        ' Removes by value, so if the same Section instance appears twice the first occurrence
        ' goes, not necessarily the one at index.
        Remove(Item(index))
    End Sub

    Public Sub RemoveLast()
        ' On an empty chain, TrattoFinal throws before anything is removed.
        Remove(TrattoFinal)
    End Sub

    Public ReadOnly Property VerticeInitial As Point3d
        Get
            Return Item(0).PointInitial
        End Get
    End Property

    Public ReadOnly Property VerticeFinal As Point3d
        Get
            Return Item(Count - 1).PointFinal
        End Get
    End Property

    Public ReadOnly Property TrattoInitial As Section
        Get
            Return Item(0)
        End Get
    End Property

    Public ReadOnly Property TrattoFinal As Section
        Get
            Return Item(Count - 1)
        End Get
    End Property

End Class
