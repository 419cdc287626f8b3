' Builds the entities for one section bar when it is constructed, and adds them to a block on
' DrawMe. The constructor normalizes the direction and calls SetMe, which picks the point form or
' the circle form by the overruling flag. The crosshair shape is read from Options.Current at that
' moment. In overruling mode DrawMe also writes the direction and diameter as xdata on the point,
' and GetSecBar reads that xdata back into a non-overruling SecBar. Dispose releases the entities
' only in non-overruling mode.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebarX

''' <summary>
''' Holds one section bar and the new, not yet saved entities that draw it. In overruling mode that
''' is a single point. Otherwise it is a circle, plus two crosshair lines unless the modality is
''' none.
''' </summary>
Public Class SecBar
    Implements IDisposable

    Private ReadOnly m_database As Database
    Private ReadOnly m_position As Point3d
    Private ReadOnly m_direction As Vector3d
    Private ReadOnly m_diameter_ud As Double
    ''' <summary>
    ''' Filled once by SetMe. Index 0 is the point or the circle, and DrawMe relies on that for the
    ''' xdata target.
    ''' </summary>
    Private ReadOnly m_DBObjects As New DBObjectCollection
    Private ReadOnly m_IsOverruling As Boolean

    Public ReadOnly Property Database As Database
        Get
            Return m_database
        End Get
    End Property

    Public ReadOnly Property Position As Point3d
        Get
            Return m_position
        End Get
    End Property

    Public ReadOnly Property Direction As Vector3d
        Get
            Return m_direction
        End Get
    End Property

    Public ReadOnly Property Diameter_ud As Double
        Get
            Return m_diameter_ud
        End Get
    End Property

    Public ReadOnly Property DBObjects As DBObjectCollection
        Get
            Return m_DBObjects
        End Get
    End Property

    Public ReadOnly Property IsOverruling As Boolean
        Get
            Return m_IsOverruling
        End Get
    End Property

#Region "Initialize"
    Public Sub New(ByVal db As Database,
                   ByVal position As Point3d,
                   ByVal direction As Vector3d,
                   ByVal diameter_ud As Double,
                   ByVal IsOverruling As Boolean)

        Me.m_database = db
        Me.m_position = position

        ' A zero-length direction falls back to the X axis; otherwise it is made unit length. For
        ' example, (3,4,0) becomes (0.6,0.8,0), so crosshair sizes depend on the diameter only.
        If direction.Length = 0 Then
            Me.m_direction = Vector3d.XAxis
        Else
            Me.m_direction = direction.GetNormal
        End If

        Me.m_diameter_ud = diameter_ud

        Me.m_IsOverruling = IsOverruling

        ' The entities are created here, so later changes to Options do not affect an existing
        ' SecBar.
        SetMe()

    End Sub


    Private Sub SetMe()

        If IsOverruling Then
            SetMeDynamic()
        Else
            SetMeStatic()
        End If

    End Sub

    Private Sub SetMeDynamic()

        Dim pt As New DBPoint(Position)
        ' Overruling mode keeps only a point on the crosshairs layer. DrawMe later attaches the
        ' xdata that describes the bar to this point.
        pt.LayerId = Layers.GetId(Database, Layers.Key.SecBarCrossHairs)

        DBObjects.Add(pt)

    End Sub

    Private Sub SetMeStatic()

        ' Vectors for crosshairs

        Dim v1 As Vector3d = Direction
        ' v2 is a vector perpendicular to the direction. v1 and v2 serve as the two crosshair
        ' axes.
        Dim v2 As Vector3d = v1.GetPerpendicularVector

        ' Circle

        Dim c As New Circle(Position, Vector3d.ZAxis, 1 / 2 * Diameter_ud)

        ' CrossHair lines

        Dim wF, hF, cF As Double

        ' Factors left unset stay 0. The plus modalities use wF and hF, and the cross modalities
        ' use cF. The internal variants fix the factor at 1 so the crosshair fits the circle.
        Select Case Options.Current.SecBars.CrossHairs
            Case Options.CrossHairsModality.internalCross
                cF = 1.0
            Case Options.CrossHairsModality.externalCross
                cF = Options.Current.SecBars.CrossFactor
            Case Options.CrossHairsModality.internalPlus
                wF = 1.0
                hF = 1.0
            Case Options.CrossHairsModality.externalPlus
                wF = Options.Current.SecBars.WidthFactor
                hF = Options.Current.SecBars.HeigthFactor
        End Select

        Dim pa1, pa2, pb1, pb2 As Point3d

        If (Options.Current.SecBars.CrossHairs = Options.CrossHairsModality.internalPlus) Or
               (Options.Current.SecBars.CrossHairs = Options.CrossHairsModality.externalPlus) Then

            ' Each arm spans factor times diameter, centred on the position. With diameter 20 and
            ' internalPlus, pa1 and pa2 lie 10 either side along v1 and touch the circle.
            pa1 = Me.Position - 1 / 2 * wF * Me.Diameter_ud * v1
            pa2 = Me.Position + 1 / 2 * wF * Me.Diameter_ud * v1
            pb1 = Me.Position - 1 / 2 * hF * Me.Diameter_ud * v2
            pb2 = Me.Position + 1 / 2 * hF * Me.Diameter_ud * v2

        ElseIf (Options.Current.SecBars.CrossHairs = Options.CrossHairsModality.internalCross) Or
            (Options.Current.SecBars.CrossHairs = Options.CrossHairsModality.externalCross) Then

            ' With v1 and v2 unit and perpendicular, each diagonal end lies OO·√2 = cF·d/2 from
            ' the centre. For d = 20 and cF = 1, OO ≈ 7.07 and the ends fall on the circle.
            Dim OO As Double = cF * Math.Sqrt(2) / 4 * Me.Diameter_ud

            pa1 = Me.Position + OO * (-v1 - v2)
            pa2 = Me.Position + OO * (v1 + v2)
            pb1 = Me.Position + OO * (-v1 + v2)
            pb2 = Me.Position + OO * (v1 - v2)
        End If

        ' With modality none, the points keep their default value, so these lines are degenerate.
        ' They are disposed below rather than drawn.
        Dim ln1 As New Line(pa1, pa2)
        Dim ln2 As New Line(pb1, pb2)

        ' assign layer and color

        Dim LayerId As ObjectId = Layers.GetId(Database, Layers.Key.invisible)
        ' The circle and both lines go on the invisible layer. Color 7 is set on the lines only.
        c.LayerId = LayerId
        ln1.LayerId = LayerId
        ln2.LayerId = LayerId

        ln1.ColorIndex = 7
        ln2.ColorIndex = 7

        ' Add to DBObjects
        Me.DBObjects.Add(c)

        ' The circle is always the first object; the lines follow only when a crosshair modality
        ' is set, and are released otherwise.
        If Not Options.Current.SecBars.CrossHairs = Options.CrossHairsModality.none Then
            Me.DBObjects.Add(ln1)
            Me.DBObjects.Add(ln2)
        Else
            ln1.Dispose()
            ln2.Dispose()
        End If

    End Sub


#End Region

#Region "Draw"

    Public Function DrawMe(ByVal BTRName As String) As ObjectIdCollection

        ' Every object is added to the named block first. The xdata write needs this, since the
        ' point only has a usable Id once it is in the database.
        Dim bid As ObjectIdCollection = Utility.AddToBTR(Me.Database, Me.DBObjects, BTRName)

        If Me.IsOverruling Then
            XdataAutoRebar.RegisterAutoRebarXdataAppNames(Me.Database)

            Dim xda As New XdataSecBar
            xda.Direction = Me.Direction
            xda.Diameter_ud = Me.Diameter_ud

            xda.Write(Me.Database, Me.DBObjects(0).Id)
        End If

        Return bid

    End Function


    Public Function DrawMe() As ObjectIdCollection

        ' This overload draws into the current space.
        Return Me.DrawMe(Utility.CurrentSpaceName(Me.Database))

    End Function

    Public Shared Function GetSecBar(ByVal db As Database,
                                    ByVal pointWithXdata As DBPoint) As SecBar

        ' Returns Nothing when the point lacks section-bar xdata. Otherwise the False argument
        ' makes the result a circle-and-crosshair bar rather than a point.
        If XdataSecBar.ContainsSecBarXData(pointWithXdata) Then

            Dim xda As New XdataSecBar
            xda.Read(pointWithXdata)

            GetSecBar = New SecBar(db,
                                   pointWithXdata.Position,
                                   xda.Direction,
                                   xda.Diameter_ud,
                                   False)

        Else

            GetSecBar = Nothing

        End If

    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Overruling objects are left undisposed, while non-overruling ones are disposed
                ' along with the SecBar. disposedValue is set even when disposing is False.
                If Not IsOverruling Then
                    For Each dbo As DBObject In DBObjects
                        dbo.Dispose()
                    Next
                End If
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
