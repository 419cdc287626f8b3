' Builds a row of section bars between two points, along with the data and end-marker types used
' with it. SecBars takes a start point, an end point, a diameter, and either a spacing or a bar
' count. In static mode it works out the missing value and lays SecBar objects along the line. In
' overruling mode it keeps only a Line on the section-bars layer, and when drawn it stores mode,
' diameter, count and spacing on that line as xdata. GetSecBars reads that xdata back and rebuilds
' a static SecBars. The SpecialEnd types build end markers as entity collections on one layer,
' while the SectionData types and AREntityResult only carry values.
Imports zalranex.AutoRebarX
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports AcCm = Autodesk.AutoCAD.Colors
Imports AcDb = Autodesk.AutoCAD.DatabaseServices
Imports AcEd = Autodesk.AutoCAD.EditorInput
Imports AcGe = Autodesk.AutoCAD.Geometry
Imports AcGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcRx = Autodesk.AutoCAD.Runtime

''' <summary>
''' Owns the SecBar objects it creates in static mode and disposes them. In overruling mode List
''' stays empty and OverruledLine stands in for the whole row.
''' </summary>
Public Class SecBars : Implements IDisposable
    Private m_database As AcDb.Database
    Public ReadOnly Property Database As AcDb.Database
        Get
            ' The db passed to the constructor, where the bars and their layer are made and drawn.
            Return Me.m_database
        End Get
    End Property

    Private m_diameter_ud As Double
    Public ReadOnly Property Diameter_ud As Double
        Get
            Return Me.m_diameter_ud
        End Get
    End Property

    ''' <summary>
    ''' Unit vector from start to end, or the X axis when the two points coincide, so bar centres
    ''' always have a direction to step along.
    ''' </summary>
    Private m_direction As AcGe.Vector3d
    Public ReadOnly Property Direction As AcGe.Vector3d
        Get
            Return Me.m_direction
        End Get
    End Property

    ''' <summary>
    ''' Filled only by SetMeStatic, so it stays empty for overruling instances and DrawMe and
    ''' Dispose have nothing to walk in that mode.
    ''' </summary>
    Private m_List As List(Of SecBar)
    Public ReadOnly Property List As List(Of SecBar)
        Get
            Return Me.m_List
        End Get
    End Property

    ''' <summary>
    ''' Fixed in the constructor. It picks whether SetMeDynamic or SetMeStatic builds the instance
    ''' and which branch DrawMe takes.
    ''' </summary>
    Private m_IsOverruling As Boolean
    Public ReadOnly Property IsOverruling As Boolean
        Get
            Return Me.m_IsOverruling
        End Get
    End Property


    ''' <summary>
    ''' Tells which of spacing and count the caller gave; SetMeStatic derives the other.
    ''' </summary>
    Private m_Mode As SpacingMode
    Public ReadOnly Property Mode As SpacingMode
        Get
            Return Me.m_Mode
        End Get
    End Property

    ''' <summary>
    ''' Costruttore se devo inserire il passo tra le distorsioni
    ''' </summary>
    ''' <param name="db">Database</param>
    ''' <param name="startPoint">Punto iniziale</param>
    ''' <param name="endPoint">Punto finale</param>
    ''' <param name="diameter_ud">Diametro dela distorsione unitaria</param>
    ''' <param name="spacing">passo tra le divisoni</param>
    Friend Sub New(ByVal db As AcDb.Database, ByVal startPoint As AcGe.Point3d, ByVal endPoint As AcGe.Point3d,
                   ByVal diameter_ud As Double,
                   ByVal spacing As Double, ByVal isOverruling As Boolean)
        ' Passes a zero count, which SetMeStatic replaces with the count that fits. This overload
        ' and the next differ only in the order of the Boolean and the number, so argument order
        ' picks the mode.
        Me.New(db, startPoint, endPoint, diameter_ud, spacing, 0, SpacingMode.FixedSpacing, isOverruling)
    End Sub

    ''' <summary>
    ''' Costruttore se devo inserire il numero di distorsioni
    ''' </summary>
    ''' <param name="db">Database</param>
    ''' <param name="startPoint">Punto iniziale</param>
    ''' <param name="endPoint">Punto finale</param>
    ''' <param name="diameter_ud">Diametro dela distorsione unitaria</param>
    ''' <param name="numberOfBars">numero di distorsioni</param>
    Friend Sub New(ByVal db As AcDb.Database, ByVal startPoint As AcGe.Point3d, ByVal endPoint As AcGe.Point3d,
                   ByVal diameter_ud As Double,
                   ByVal isOverruling As Boolean, ByVal numberOfBars As Integer)
        ' Passes a zero spacing, which SetMeStatic replaces with the length divided by the number
        ' of gaps between bars.
        Me.New(db, startPoint, endPoint, diameter_ud, 0, numberOfBars, SpacingMode.FixedNumber, isOverruling)
    End Sub
    ''' <summary>
    ''' Shared path for both public constructors: it stores the inputs, then builds either the
    ''' static bars or the overruled line.
    ''' </summary>
    Private Sub New(ByVal db As AcDb.Database, ByVal startPoint As AcGe.Point3d, ByVal endPoint As AcGe.Point3d,
                   ByVal diameter_ud As Double, ByVal spacing_ud As Double, ByVal numOfBars As Integer,
                   ByVal mode As SpacingMode, ByVal isOverruling As Boolean)

        Me.m_database = db

        ' Exact point comparison. A zero-length vector cannot be normalized, so identical points
        ' fall back to the X axis.
        If Not startPoint.Equals(endPoint) Then
            Me.m_direction = startPoint.GetVectorTo(endPoint).GetNormal()
        Else
            Me.m_direction = AcGe.Vector3d.XAxis
        End If

        ' Start and end must be stored before SetMeStatic or SetMeDynamic runs, since both read
        ' them.
        Me.m_StartPoint = startPoint
        Me.m_EndPoint = endPoint
        Me.m_diameter_ud = diameter_ud

        Me.m_Mode = mode

        ' A negative spacing or count is taken as its magnitude, so bars always step from the
        ' start point toward the end point.
        Me.m_Spacing_ud = Math.Abs(spacing_ud)
        Me.m_NumOfBars = Math.Abs(numOfBars)

        Me.m_IsOverruling = isOverruling

        ' Created in both modes so that List is never Nothing when DrawMe or Dispose walks it.
        Me.m_List = New List(Of SecBar)
        If IsOverruling Then
            Me.SetMeDynamic()
        Else
            Me.SetMeStatic()
        End If
    End Sub

    ''' <summary>
    ''' Derives whichever of count and spacing was not given, then creates one SecBar per position.
    ''' It runs only for non-overruling instances.
    ''' </summary>
    Private Sub SetMeStatic()
        Dim myLength As Double = StartPoint.GetVectorTo(EndPoint).Length
        Select Case Mode
            Case SpacingMode.FixedSpacing
                ' A zero spacing would divide by zero in NumberOfBarsBySpacing, so it yields a
                ' single bar at the start point.
                If Spacing_ud = 0 Then
                    Me.m_NumOfBars = 1 ' nel caso di spacing nulla devo avere 1 sola armatura sicuramente
                Else
                    Me.m_NumOfBars = NumberOfBarsBySpacing(myLength, Spacing_ud)
                End If
            Case SpacingMode.FixedNumber
                ' With 0 or 1 bars there is no gap to divide by, so spacing becomes 0. For
                ' example, length 1000 with 5 bars gives spacing 1000 / 4 = 250.
                If (Me.m_NumOfBars = 0 Or Me.m_NumOfBars = 1) Then
                    Me.m_Spacing_ud = 0
                Else
                    Me.m_Spacing_ud = myLength / (Me.m_NumOfBars - 1)
                End If
        End Select
        ' Centres step from the start point along Direction, so spacing 250 puts them at 0, 250,
        ' 500, 750 and 1000. A count of 0 runs no iteration and leaves List empty.
        For index As Integer = 1 To Me.NumOfBars
            Dim center = Me.StartPoint + (index - 1) * Spacing_ud * Direction
            Me.List.Add(New SecBar(Me.Database, center, Me.Direction, Me.Diameter_ud, False))
        Next
    End Sub

    ''' <summary>
    ''' The spacings that fit are counted down, and the spacing is kept as given, so no bar lies
    ''' past the end. Length 1000 at spacing 200 gives 6 bars ending on the end point. Length 1050
    ''' or 1100 gives 5.25 or 5.5, so 5 spacings, 6 bars, and the last one stops 50 or 100 short.
    ''' The margin keeps a whole count whole.
    ''' </summary>
    Friend Shared Function NumberOfBarsBySpacing(length As Double, spacing As Double) As Integer
        ' Floor counts the whole spacings that fit, and +1 adds the bar at the start. A quotient
        ' that comes out as 4.9999999999 through rounding would floor to 4 and lose a bar; with
        ' the margin it gives 5 spacings and 6 bars. Convert.ToInt32 throws OverflowException if
        ' the result exceeds the Integer range.
        Return Convert.ToInt32(Math.Floor(length / spacing + 0.000001)) + 1
    End Function

    ''' <summary>
    ''' Builds only the line from start to end and puts it on the section-bars layer; no count or
    ''' spacing is derived here.
    ''' </summary>
    Private Sub SetMeDynamic()
        Me.mOverruledLine = New AcDb.Line(StartPoint, EndPoint)
        Me.OverruledLine.LayerId = Layers.GetId(Me.Database, Layers.Key.sectionBars)

    End Sub

    ''' <summary>
    ''' Also stored in the xdata, where GetSecBars uses it to choose which public constructor to
    ''' call.
    ''' </summary>
    Public Enum SpacingMode
        FixedSpacing
        FixedNumber
    End Enum

    Private m_StartPoint As AcGe.Point3d
    Public ReadOnly Property StartPoint As AcGe.Point3d
        Get
            Return Me.m_StartPoint
        End Get
    End Property

    Private m_EndPoint As AcGe.Point3d
    Public ReadOnly Property EndPoint As AcGe.Point3d
        Get
            Return Me.m_EndPoint
        End Get
    End Property


    ''' <summary>
    ''' In overruling mode the whole row is one line carrying its parameters as xdata. Otherwise
    ''' each SecBar draws itself into the named block table record.
    ''' </summary>
    Public Overloads Sub DrawMe(ByVal BTRName As String)

        If Me.IsOverruling Then
            ' The line goes into the block table record before its xdata is written, because Write
            ' is given OverruledLine.Id and an AutoCAD entity has no valid Id until it belongs to
            ' a database.
            Utility.AddToBTR(Me.Database, Me.OverruledLine, BTRName)
            ' Application names are registered first, since AutoCAD accepts xdata only under a
            ' registered application name.
            XdataAutoRebar.RegisterAutoRebarXdataAppNames(Database)
            Dim xdata As New XdataSecBars
            xdata.Mode = Me.Mode
            xdata.Diameter_ud = Me.Diameter_ud
            ' Because SetMeDynamic derives neither value, the count is 0 in FixedSpacing mode and
            ' the spacing is 0 in FixedNumber mode. GetSecBars reads back only the field that
            ' matches Mode.
            xdata.NumOfBars = Me.NumOfBars
            xdata.Spacing_ud = Me.Spacing_ud
            xdata.Write(Me.Database, Me.OverruledLine.Id)
        Else
            For Each bar As SecBar In Me.List
                bar.DrawMe(BTRName)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Draws into whatever space Utility.CurrentSpaceName reports for this database.
    ''' </summary>
    Public Overloads Sub DrawMe()
        Me.DrawMe(Utility.CurrentSpaceName(Me.Database))
    End Sub

    Private m_Spacing_ud As Double
    Public ReadOnly Property Spacing_ud As Double
        Get
            Return Me.m_Spacing_ud
        End Get
    End Property

    Private m_NumOfBars As Integer
    Public ReadOnly Property NumOfBars As Integer
        Get
            Return Me.m_NumOfBars
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the row stored on an overruled line. The line supplies start, end and database, and
    ''' its xdata supplies the diameter plus the spacing or count for the stored mode. Every
    ''' non-Nothing result is a static instance with bars in List. Nothing comes back when the xdata
    ''' cannot be read or holds an unknown mode.
    ''' </summary>
    Public Shared Function GetSecBars(ByVal db As AcDb.Database, ByVal lineWithXdata As AcDb.Line) As SecBars
        Dim xdata As XdataSecBars
        xdata = New XdataSecBars
        If xdata.Read(lineWithXdata) Then
            Select Case xdata.Mode
                Case SpacingMode.FixedSpacing
                    Return New SecBars(lineWithXdata.Database, lineWithXdata.StartPoint, lineWithXdata.EndPoint, xdata.Diameter_ud, xdata.Spacing_ud, False)
                Case SpacingMode.FixedNumber
                    Return New SecBars(lineWithXdata.Database, lineWithXdata.StartPoint, lineWithXdata.EndPoint, xdata.Diameter_ud, False, xdata.NumOfBars)
                Case Else
                    Return Nothing
            End Select
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Set only by SetMeDynamic, so it is Nothing for static instances.
    ''' </summary>
    Private mOverruledLine As AcDb.Line
    Public ReadOnly Property OverruledLine As AcDb.Line
        Get
            Return Me.mOverruledLine
        End Get
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the first call with disposing True disposes the SecBar objects in List; later calls
        ' do nothing. A call with disposing False still sets the flag.
        If Not Me.disposedValue Then
            If disposing Then
                For Each item As SecBar In Me.List
                    item.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice viene aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class

''' <summary>
''' Base for the section descriptions below. The protected constructor means only subclasses can be
''' created.
''' </summary>
Public MustInherit Class SectionData
    Protected Sub New()
    End Sub
End Class

''' <summary>
''' Holds one point for a continuous curved section appended to the previous one. The point is fixed
''' at construction.
''' </summary>
Public Class OnePointAppendedContinuousCurvedSectionData : Inherits SectionData
    Public Sub New(ByVal point As AcGe.Point3d)
        Me.mPoint = point
    End Sub

    Private mPoint As AcGe.Point3d
    Public ReadOnly Property point As AcGe.Point3d
        Get
            Return Me.mPoint
        End Get
    End Property

End Class

''' <summary>
''' Holds a radius and a signed angle, both stored as given without checks.
''' </summary>
Public Class AngleRadiusAppendedContinuousCurvedSectionData : Inherits SectionData
    Public Sub New(ByVal radius As Double, ByVal signedAngle As Double)
        Me.mRadius = radius
        Me.mSignedAngle = signedAngle
    End Sub

    Private mRadius As Double
    Public ReadOnly Property Radius As Double
        Get
            Return Me.mRadius
        End Get
    End Property

    Private mSignedAngle As Double
    Public ReadOnly Property SignedAngle As Double
        Get
            Return Me.mSignedAngle
        End Get
    End Property
End Class

''' <summary>
''' Holds two points for a discontinuous curved section appended to the previous one.
''' </summary>
Public Class AppendedDiscontinuousCurvedSectionData : Inherits SectionData
    Public Sub New(ByVal point1 As AcGe.Point3d, ByVal point2 As AcGe.Point3d)
        Me.mPoint1 = point1
        Me.mPoint2 = point2
    End Sub
    Private mPoint1 As AcGe.Point3d
    Public ReadOnly Property Point1 As AcGe.Point3d
        Get
            Return Me.mPoint1
        End Get
    End Property

    Private mPoint2 As AcGe.Point3d
    Public ReadOnly Property Point2 As AcGe.Point3d
        Get
            Return Me.mPoint2
        End Get
    End Property
End Class

''' <summary>
''' Holds the three points of a starting curved section, stored in the order given.
''' </summary>
Public Class InitialCurvedSectionData : Inherits SectionData
    Public Sub New(ByVal point1 As AcGe.Point3d, ByVal point2 As AcGe.Point3d, ByVal point3 As AcGe.Point3d)
        Me.mPoint1 = point1
        Me.mPoint2 = point2
        Me.mPoint3 = point3
    End Sub

    Private mPoint1 As AcGe.Point3d
    Public ReadOnly Property Point1 As AcGe.Point3d
        Get
            Return Me.mPoint1
        End Get
    End Property

    Private mPoint2 As AcGe.Point3d
    Public ReadOnly Property Point2 As AcGe.Point3d
        Get
            Return Me.mPoint2
        End Get
    End Property

    Private mPoint3 As AcGe.Point3d
    Public ReadOnly Property Point3 As AcGe.Point3d
        Get
            Return Me.mPoint3
        End Get
    End Property
End Class

''' <summary>
''' Holds only a length for a continuous straight section appended to the previous one; the value is
''' not checked.
''' </summary>
Public Class AppendedContinuousStraightSectionData : Inherits SectionData
    Public Sub New(ByVal length As Double)
        Me.mLunghezza = length
    End Sub

    Private mLunghezza As Double
    Public ReadOnly Property Length As Double
        Get
            Return Me.mLunghezza
        End Get
    End Property

End Class

''' <summary>
''' Holds one point for a discontinuous straight section appended to the previous one.
''' </summary>
Public Class AppendedDiscontinuousStraightSectionData : Inherits SectionData

    Public Sub New(ByVal point As AcGe.Point3d)
        Me.mPoint = point
    End Sub
    Private mPoint As AcGe.Point3d
    Public ReadOnly Property Point As AcGe.Point3d
        Get
            Return Me.mPoint
        End Get
    End Property
End Class

''' <summary>
''' Holds the two points of a starting straight section.
''' </summary>
Public Class InitialStraightSectionData : Inherits SectionData
    Public Sub New(ByVal point1 As AcGe.Point3d, ByVal point2 As AcGe.Point3d)
        Me.mPoint1 = point1
        Me.mPoint2 = point2
    End Sub

    Private mPoint1 As AcGe.Point3d
    Public ReadOnly Property Point1 As AcGe.Point3d
        Get
            Return Me.mPoint1
        End Get
    End Property

    Private mPoint2 As AcGe.Point3d
    Public ReadOnly Property Point2 As AcGe.Point3d
        Get
            Return Me.mPoint2
        End Get
    End Property
End Class

''' <summary>
''' Base for end markers: it keeps a position, a direction and a diameter, and builds entities into
''' DBObjectCollection with their Ids in ObjectIdCollection, all on one layer. The property setters
''' call SpecialEnd.SetMe, whose body is empty. The geometry comes from each subclass's own private
''' SetMe, which its constructor calls last.
''' </summary>
Public Class SpecialEnd
    Public Enum SpecialEndType
        None
        Section
        Thread
        Coupler
    End Enum

    Private mPosition As AcGe.Point3d
    Public Property Position As AcGe.Point3d
        Get
            ' Point3d is a structure, so an unset position compares equal to Nothing and the
            ' getter returns Origin.
            If Me.mPosition = Nothing Then
                Return AcGe.Point3d.Origin
            Else
                Return Me.mPosition
            End If
        End Get
        Set(ByVal value As AcGe.Point3d)
            Me.mPosition = value
            Me.SetMe()
        End Set
    End Property

    Private mDirection As AcGe.Vector3d
    Public Property Direction As AcGe.Vector3d
        Get
            ' An unset or zero-length direction reads as the X axis, so callers always get a
            ' non-zero vector.
            If Me.mDirection = Nothing Then
                Return AcGe.Vector3d.XAxis
            Else
                If Me.mDirection.Length = 0 Then
                    Return AcGe.Vector3d.XAxis
                Else
                    Return Me.mDirection
                End If
            End If
        End Get
        Set(ByVal value As AcGe.Vector3d)
            ' Zero-length values are ignored and the previous direction is kept.
            If value.Length <> 0 Then
                Me.mDirection = value
                Me.SetMe()
            End If
        End Set
    End Property

    Private mDiameter_ud As Double
    Public Property Diameter_ud As Double
        Get
            Return Me.mDiameter_ud
        End Get
        Set(ByVal value As Double)
            ' Non-positive diameters are ignored, so an unset diameter stays 0.
            If value > 0 Then
                Me.mDiameter_ud = value
                Me.SetMe()
            End If
        End Set
    End Property

    Public Sub SetMe()

    End Sub

    Private mDBObjectCollection As AcDb.DBObjectCollection
    Public Property DBObjectCollection As AcDb.DBObjectCollection
        Get
            ' Created lazily, so callers can add to it without checking for Nothing.
            If Me.mDBObjectCollection Is Nothing Then
                Me.mDBObjectCollection = New AcDb.DBObjectCollection
            End If
            Return Me.mDBObjectCollection
        End Get
        Set(ByVal value As AcDb.DBObjectCollection)
            Me.mDBObjectCollection = value

        End Set
    End Property

    Private mObjectIdCollection As AcDb.ObjectIdCollection
    Public Property ObjectIdCollection As AcDb.ObjectIdCollection
        Get
            If Me.mObjectIdCollection Is Nothing Then
                Me.mObjectIdCollection = New AcDb.ObjectIdCollection
            End If
            Return Me.mObjectIdCollection
        End Get
        Set(ByVal value As AcDb.ObjectIdCollection)
            Me.mObjectIdCollection = value
        End Set
    End Property

    Private mLayerId As AcDb.ObjectId
    Public Property LayerId As AcDb.ObjectId
        Get
            ' An unset layer resolves to the hidden-bars layer of the working database and is
            ' cached for later reads.
            If Me.mLayerId = Nothing Then
                Me.mLayerId = Layers.GetId(AcDb.HostApplicationServices.WorkingDatabase, Layers.Key.hiddenBars)
            End If
            Return Me.mLayerId
        End Get
        Set(value As AcDb.ObjectId)
            Me.mLayerId = value
            Dim obj As AcDb.Entity
            ' Each object in the collection is cast to Entity to take the layer. Setting LayerId
            ' is what moves already-built geometry onto the layer.
            For Each obj In Me.DBObjectCollection
                obj.LayerId = Me.mLayerId
            Next
        End Set
    End Property
End Class

''' <summary>
''' Draws a closed rectangle around the bar end, plus the same thread lines as SpecialEndThread.
''' </summary>
Public Class SpecialEndCoupler : Inherits SpecialEnd
    Private Const widthFactor As Double = 2
    Private Const lengthFactor As Double = 2
    Public Sub New(ByVal Position As AcGe.Point3d, ByVal direction As AcGe.Vector3d, ByVal diameter As Double)
        Me.Position = Position
        Me.Direction = direction / direction.Length
        Me.Diameter_ud = diameter

        Me.SetMe()
    End Sub
    Private Sub SetMe()
        Me.DBObjectCollection.Clear()
        Me.ObjectIdCollection.Clear()

        Dim perpendicularDirection As AcGe.Vector3d = Me.Direction.GetPerpendicularVector()
        Dim points(3) As AcGe.Point3d
        ' Corners lie 2 diameters either way along Direction and 1 diameter either way along the
        ' perpendicular vector. With diameter 10 the box runs 40 along Direction, centred on
        ' Position.
        points(0) = Me.Position + 1.0 * Me.Diameter_ud * perpendicularDirection - 2.0 * Me.Diameter_ud * Me.Direction
        points(1) = Me.Position + 1.0 * Me.Diameter_ud * perpendicularDirection + 2.0 * Me.Diameter_ud * Me.Direction
        points(2) = Me.Position - 1.0 * Me.Diameter_ud * perpendicularDirection + 2.0 * Me.Diameter_ud * Me.Direction
        points(3) = Me.Position - 1.0 * Me.Diameter_ud * perpendicularDirection - 2.0 * Me.Diameter_ud * Me.Direction
        Dim pl As New AcDb.Polyline(4)
        ' Each vertex is inserted at index 0, so the polyline holds the corners in reverse order
        ' with points(3) first. Closing it joins the last vertex back to the first.
        For i As Integer = 1 To 4
            pl.AddVertexAt(0, Utility.To2d(points(i - 1)), 0, 0, 0)
            pl.Closed = True
        Next
        Me.DBObjectCollection.Add(pl)
        Me.ObjectIdCollection.Add(pl.Id)

        ' The thread lines lie 0.25 to 1.75 diameters behind Position, inside the rear half of the
        ' box.
        SpecialEndThread.AddThread(Me.DBObjectCollection, Me.ObjectIdCollection, Me.Position, Me.Direction, Me.Diameter_ud)
        ' Reading LayerId and writing it back applies the resolved layer to the entities just
        ' added.
        Me.LayerId = Me.LayerId
    End Sub
End Class

''' <summary>
''' Reuses the geometry of a single SecBar placed at Position.
''' </summary>
Public Class SpecialEndCrossSection : Inherits SpecialEnd
    Private Const widthFactor As Double = 2
    Private Const lengthFactor As Double = 2

    Public Sub New(ByVal Position As AcGe.Point3d, ByVal direction As AcGe.Vector3d, ByVal diameter As Double)
        Me.Position = Position
        Me.Direction = direction / direction.Length
        Me.Diameter_ud = diameter

        Me.SetMe()
    End Sub
    Private Sub SetMe()
        Me.DBObjectCollection.Clear()
        Me.ObjectIdCollection.Clear()

        ' Created in the working database, the same one LayerId resolves against. Its objects are
        ' then copied into this end's collections.
        Dim bar As SecBar = New SecBar(AcDb.HostApplicationServices.WorkingDatabase, Me.Position, Me.Direction, Me.Diameter_ud, False)
        For Each obj As AcDb.DBObject In bar.DBObjects
            Me.DBObjectCollection.Add(obj)
            Me.ObjectIdCollection.Add(obj.Id)
        Next
        Me.LayerId = Me.LayerId
    End Sub
End Class

''' <summary>
''' Marks a threaded end with four short cross lines behind Position.
''' </summary>
Public Class SpecialEndThread : Inherits SpecialEnd

    Private Const numOfThreads As Byte = 4
    Private Const threadWidthFactor As Double = 1.5
    Private Const threadStartSpacingFactor As Double = 0.25
    Private Const threadSpacingFactor As Double = 0.5

    Public Sub New(ByVal Position As AcGe.Point3d, ByVal direction As AcGe.Vector3d, ByVal diameter As Double)
        Me.Position = Position
        Me.Direction = direction / direction.Length
        Me.Diameter_ud = diameter

        Me.SetMe()
    End Sub
    ''' <summary>
    ''' Rebuilds from scratch, clearing both collections first, then applies the layer the same way
    ''' the other ends do.
    ''' </summary>
    Private Sub SetMe()
        Me.DBObjectCollection.Clear()
        Me.ObjectIdCollection.Clear()

        SpecialEndThread.AddThread(Me.DBObjectCollection, Me.ObjectIdCollection, Me.Position, Me.Direction, Me.Diameter_ud)
        Me.LayerId = Me.LayerId
    End Sub

    ''' <summary>
    ''' Aggiunge un filetto alla collection
    ''' </summary>
    ''' <param name="dbObjectCollection"></param>
    ''' <param name="objectIdCollection"></param>
    ''' <param name="Position"></param>
    ''' <param name="direction">deve essere un versore</param>
    ''' <param name="diameter_ud"></param>
    Public Shared Sub AddThread(ByVal dbObjectCollection As AcDb.DBObjectCollection,
                                ByVal objectIdCollection As AcDb.ObjectIdCollection,
                                ByVal Position As AcGe.Point3d, ByVal direction As AcGe.Vector3d, ByVal diameter_ud As Double)

        ' Holds one top point and one bottom point per thread line, four of each.
        Dim topPoints() As AcGe.Point3d = New AcGe.Point3d(numOfThreads - 1) {}
        Dim bottomPoints() As AcGe.Point3d = New AcGe.Point3d(numOfThreads - 1) {}

        Dim perpendicularDirection As AcGe.Vector3d = direction.GetPerpendicularVector()

        For i As Integer = 1 To numOfThreads
            ' Line i sits (0.25 + 0.5·(i−1)) diameters behind Position and runs from +0.75 to
            ' −0.75 diameters along the perpendicular vector, so it is centred on the bar axis.
            ' With diameter 10 the lines sit 2.5, 7.5, 12.5 and 17.5 behind Position. A non-unit
            ' direction would scale those offsets, which is why direction must be a unit vector.
            topPoints(i - 1) = Position - (threadStartSpacingFactor + (i - 1) * threadSpacingFactor) * diameter_ud * direction + 0.75 * diameter_ud * perpendicularDirection
            bottomPoints(i - 1) = topPoints(i - 1) - threadWidthFactor * diameter_ud * perpendicularDirection
            Dim l As New AcDb.Line(topPoints(i - 1), bottomPoints(i - 1))
            dbObjectCollection.Add(l)
            objectIdCollection.Add(l.Id)
        Next

    End Sub

End Class

''' <summary>
''' Pairs an entity selection result with an application name string; both are plain settable values
''' with no checks.
''' </summary>
Public Class AREntityResult
    Private mPrompEntityResult As AcEd.PromptEntityResult
    Public Property PromptEntityResult As AcEd.PromptEntityResult
        Get
            Return Me.mPrompEntityResult
        End Get
        Set(value As AcEd.PromptEntityResult)
            Me.mPrompEntityResult = value
        End Set
    End Property

    Private mRegAppName As String
    Public Property RegAppName As String
        Get
            Return Me.mRegAppName
        End Get
        Set(value As String)
            Me.mRegAppName = value
        End Set
    End Property
End Class
