' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.DatabaseServices): entities, blocks, attributes, dimensions.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    ''' <summary>
    ''' Only two of AutoCAD's horizontal text modes are defined here. The managed API also has
    ''' TextCenter, TextRight, TextAlign and TextFit, and DBText's layout in this stub has no case
    ''' for them.
    ''' </summary>
    Public Enum TextHorizontalMode
        TextLeft = 0
        TextMid = 4
    End Enum

    ''' <summary>
    ''' Only the baseline and middle vertical modes exist here, whereas AutoCAD also defines
    ''' TextBottom and TextTop.
    ''' </summary>
    Public Enum TextVerticalMode
        TextBase = 0
        TextVerticalMid = 2
    End Enum

    Public MustInherit Class Entity
        Inherits DBObject
        Private mLayerId As ObjectId
        Private mLayerName As String

        ''' <summary>ACI colour: 256 ByLayer (the default), 0 ByBlock.</summary>
        Public Property ColorIndex As Integer = 256
        ''' <summary>The layer's name; setting looks the layer up in the entity's database (else the working one).</summary>
        Public Property Layer As String
            Get
                Dim record = TryCast(mLayerId.Target, LayerTableRecord)
                Return If(record Is Nothing, If(mLayerName, "0"), record.Name)
            End Get
            Set(value As String)
                Dim db = If(Database, HostApplicationServices.WorkingDatabase)
                If db Is Nothing Then
                    mLayerName = value
                    mLayerId = ObjectId.Null
                    Return
                End If
                Dim record = db.LayerTableInternal.Find(value)
                If record Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
                mLayerId = record.Id
                mLayerName = record.Name
            End Set
        End Property
        Public Property LayerId As ObjectId
            Get
                Return mLayerId
            End Get
            Set(value As ObjectId)
                mLayerId = value
                Dim record = TryCast(value.Target, LayerTableRecord)
                If record IsNot Nothing Then mLayerName = record.Name
            End Set
        End Property

        Friend Overrides Sub OnAddedToDatabase()
            If mLayerId.IsNull Then
                Dim record = If(mLayerName Is Nothing, Nothing, Database.LayerTableInternal.Find(mLayerName))
                LayerId = If(record Is Nothing, Database.Clayer, record.Id)
            End If
        End Sub
        Friend Sub CopyPropertiesTo(other As Entity)
            other.mLayerId = mLayerId
            other.mLayerName = mLayerName
            other.ColorIndex = ColorIndex
        End Sub

        ''' <summary>Runtime.Exception (eInvalidExtents) when the entity has no extents.</summary>
        Public ReadOnly Property GeometricExtents As Extents3d
            Get
                Return ComputeExtents()
            End Get
        End Property
        Protected Friend Overridable Function ComputeExtents() As Extents3d
            Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
        End Function

        ''' <summary>Transforms through the first applicable TransformOverrule, else the entity's own transform.</summary>
        Public Sub TransformBy(transform As Matrix3d)
            Dim ov = Overrule.First(Of TransformOverrule)(Me)
            If ov IsNot Nothing Then ov.TransformBy(Me, transform) Else SubTransformBy(transform)
        End Sub
        Protected Friend Overridable Sub SubTransformBy(transform As Matrix3d)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        ''' <summary>Explodes through the first applicable TransformOverrule, else the entity's own explode (new entities in no database).</summary>
        Public Sub Explode(entitySet As DBObjectCollection)
            Dim ov = Overrule.First(Of TransformOverrule)(Me)
            If ov IsNot Nothing Then ov.Explode(Me, entitySet) Else SubExplode(entitySet)
        End Sub
        Protected Friend Overridable Sub SubExplode(entitySet As DBObjectCollection)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub

        ''' <summary>Lists the entity on the command line through the first applicable PropertiesOverrule, else its own listing.</summary>
        Public Sub List()
            Dim ov = Overrule.First(Of PropertiesOverrule)(Me)
            If ov IsNot Nothing Then ov.List(Me) Else SubList()
        End Sub
        Protected Friend Overridable Sub SubList()
            Dim output = EditorInput.Editor.Output
            ' The listing here is just the DXF name, layer and handle. AutoCAD's LIST output also
            ' reports the space and each entity type's own geometric data.
            output.WriteLine("                  " & RXObject.GetClass(Me.GetType()).DxfName & "  Layer: """ & Layer & """")
            output.WriteLine("                  Handle = " & Handle.ToString())
        End Sub

        ''' <summary>The entity's own snap points for the modes asked.</summary>
        Protected Friend Overridable Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
        End Sub

        Friend Shared Function Has(modes As ObjectSnapModes, mode As ObjectSnapModes) As Boolean
            Return (modes And mode) = mode
        End Function
        ''' <summary>The X axis of the plane with this normal (AutoCAD's arbitrary axis).</summary>
        Friend Shared Function PlaneXAxis(normal As Vector3d) As Vector3d
            If normal.GetNormal().IsEqualTo(Vector3d.ZAxis) Then Return Vector3d.XAxis
            Return Vector3d.XAxis.TransformBy(Matrix3d.PlaneToWorld(normal))
        End Function
    End Class

    Public MustInherit Class Curve
        Inherits Entity

        Public MustOverride Property StartPoint As Point3d
        Public MustOverride Property EndPoint As Point3d
        ''' <summary>The curve as geometry segments, in order.</summary>
        Friend MustOverride Function Segments() As List(Of Curve3d)

        ''' <summary>
        ''' The extend argument is ignored by this base version, and so for Polyline and Circle too.
        ''' In AutoCAD, passing true lets the closest point fall on the curve's extension.
        ''' </summary>
        Public Overridable Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            Dim best = StartPoint, bestDistance = Double.MaxValue
            For Each seg In Segments()
                Dim p = seg.GetClosestPointTo(givenPoint).Point
                If p.DistanceTo(givenPoint) < bestDistance Then
                    best = p
                    bestDistance = p.DistanceTo(givenPoint)
                End If
            Next
            Return best
        End Function

        ''' <summary>Length along the curve to a point on it (Runtime.Exception eInvalidInput when it is not on it).</summary>
        Public Overridable Function GetDistAtPoint(point As Point3d) As Double
            Dim before = 0.0, bestDistance = Double.MaxValue, result = 0.0
            For Each seg In Segments()
                Dim onSeg = seg.GetClosestPointTo(point)
                Dim d = onSeg.Point.DistanceTo(point)
                If d < bestDistance - 0.000000000001 Then
                    bestDistance = d
                    result = before + seg.GetLength(StartParameter(seg), onSeg.Parameter, 0)
                End If
                before += seg.GetLength(StartParameter(seg), EndParameter(seg), 0)
            Next
            If bestDistance > 0.000001 * Math.Max(1, before) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Return result
        End Function

        Private Shared Function StartParameter(seg As Curve3d) As Double
            Dim arc = TryCast(seg, CircularArc3d)
            Return If(arc Is Nothing, 0, arc.StartAngle)
        End Function
        Private Shared Function EndParameter(seg As Curve3d) As Double
            Dim arc = TryCast(seg, CircularArc3d)
            Return If(arc Is Nothing, 1, arc.EndAngle)
        End Function
    End Class

    Public Class Line
        Inherits Curve
        Private mStart, mEnd As Point3d

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            mStart = pointer1
            mEnd = pointer2
        End Sub

        Public Overrides Property StartPoint As Point3d
            Get
                Return mStart
            End Get
            Set(value As Point3d)
                mStart = value
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return mEnd
            End Get
            Set(value As Point3d)
                mEnd = value
            End Set
        End Property
        Public Property Normal As Vector3d = Vector3d.ZAxis
        Public ReadOnly Property Delta As Vector3d
            Get
                Return mStart.GetVectorTo(mEnd)
            End Get
        End Property
        Public ReadOnly Property Length As Double
            Get
                Return mStart.DistanceTo(mEnd)
            End Get
        End Property

        Friend Overrides Function Segments() As List(Of Curve3d)
            Return New List(Of Curve3d) From {New LineSegment3d(mStart, mEnd)}
        End Function
        Public Overrides Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            If extend AndAlso Length > 0 Then Return New Line3d(mStart, mEnd).GetClosestPointTo(givenPoint).Point
            If Length = 0 Then Return mStart
            Return MyBase.GetClosestPointTo(givenPoint, extend)
        End Function
        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            wd.Geometry.WorldLine(mStart, mEnd)
            Return True
        End Function
        Protected Friend Overrides Function ComputeExtents() As Extents3d
            Return Extents3d.Around({mStart, mEnd})
        End Function
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            mStart = mStart.TransformBy(transform)
            mEnd = mEnd.TransformBy(transform)
            Normal = Normal.TransformBy(transform).GetNormal()
        End Sub
        Protected Friend Overrides Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
            If Has(snapMode, ObjectSnapModes.ModeEnd) Then
                snapPoints.Add(mStart)
                snapPoints.Add(mEnd)
            End If
            If Has(snapMode, ObjectSnapModes.ModeMid) Then snapPoints.Add(mStart + 0.5 * Delta)
            If Has(snapMode, ObjectSnapModes.ModeNear) Then snapPoints.Add(GetClosestPointTo(pickPoint, False))
        End Sub
    End Class

    ''' <summary>A lightweight polyline: 2D vertices with bulges in the plane of Normal at Elevation.</summary>
    Public Class Polyline
        Inherits Curve

        Private Structure Vertex
            Public Point As Point2d
            Public Bulge, StartWidth, EndWidth As Double
        End Structure

        Private mVertices As New List(Of Vertex)
        Private mNormal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub
        Public Sub New(vertices As Integer)
            mVertices.Capacity = Math.Max(vertices, 0)
        End Sub

        Public Property Closed As Boolean
        Public Property Elevation As Double
        Public Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value.GetNormal()
            End Set
        End Property
        Public ReadOnly Property NumberOfVertices As Integer
            Get
                Return mVertices.Count
            End Get
        End Property

        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            If index < 0 OrElse index > mVertices.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
            mVertices.Insert(index, New Vertex With {.Point = pt, .Bulge = bulge, .StartWidth = startWidth, .EndWidth = endWidth})
        End Sub
        Public Sub RemoveVertexAt(index As Integer)
            CheckIndex(index)
            mVertices.RemoveAt(index)
        End Sub
        Public Function GetPoint2dAt(index As Integer) As Point2d
            CheckIndex(index)
            Return mVertices(index).Point
        End Function
        Public Function GetPoint3dAt(index As Integer) As Point3d
            Return ToWorld(GetPoint2dAt(index))
        End Function
        Public Sub SetPointAt(index As Integer, pt As Point2d)
            CheckIndex(index)
            Dim v = mVertices(index)
            v.Point = pt
            mVertices(index) = v
        End Sub
        Public Function GetBulgeAt(index As Integer) As Double
            CheckIndex(index)
            Return mVertices(index).Bulge
        End Function
        Public Sub SetBulgeAt(index As Integer, bulge As Double)
            CheckIndex(index)
            Dim v = mVertices(index)
            v.Bulge = bulge
            mVertices(index) = v
        End Sub
        ''' <summary>The arc of a segment with a bulge (its start at vertex index); Runtime.Exception for a straight one.</summary>
        Public Function GetArcSegmentAt(index As Integer) As CircularArc3d
            CheckSegment(index)
            If mVertices(index).Bulge = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
            Return ArcOf(index)
        End Function

        ''' <summary>Total length, arcs included.</summary>
        Public ReadOnly Property Length As Double
            Get
                Dim total = 0.0
                For i = 0 To SegmentCount - 1
                    Dim c = SegmentStart(i).GetDistanceTo(SegmentEnd(i)), b = mVertices(i).Bulge
                    If b = 0 OrElse c = 0 Then
                        total += c
                    Else
                        Dim theta = 4 * Math.Atan(Math.Abs(b))
                        total += theta * c / (2 * Math.Sin(theta / 2))
                    End If
                Next
                Return total
            End Get
        End Property

        Public Overrides Property StartPoint As Point3d
            Get
                Return GetPoint3dAt(0)
            End Get
            Set(value As Point3d)
                SetPointAt(0, ToPlane(value))
            End Set
        End Property
        ''' <summary>The last vertex; the first one when closed.</summary>
        Public Overrides Property EndPoint As Point3d
            Get
                Return If(Closed, GetPoint3dAt(0), GetPoint3dAt(mVertices.Count - 1))
            End Get
            Set(value As Point3d)
                SetPointAt(If(Closed, 0, mVertices.Count - 1), ToPlane(value))
            End Set
        End Property

        Private ReadOnly Property SegmentCount As Integer
            Get
                If mVertices.Count < 2 Then Return 0
                Return If(Closed, mVertices.Count, mVertices.Count - 1)
            End Get
        End Property
        Private Function SegmentStart(i As Integer) As Point2d
            Return mVertices(i).Point
        End Function
        Private Function SegmentEnd(i As Integer) As Point2d
            Return mVertices((i + 1) Mod mVertices.Count).Point
        End Function
        Private Sub CheckIndex(index As Integer)
            If index < 0 OrElse index >= mVertices.Count Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
        End Sub
        Private Sub CheckSegment(index As Integer)
            If index < 0 OrElse index >= SegmentCount Then Throw New Runtime.Exception(ErrorStatus.InvalidIndex)
        End Sub
        Private Function ToWorld(p As Point2d) As Point3d
            Dim local As New Point3d(p.X, p.Y, Elevation)
            If mNormal.IsEqualTo(Vector3d.ZAxis) Then Return local
            Return local.TransformBy(Matrix3d.PlaneToWorld(mNormal))
        End Function
        Private Function ToPlane(p As Point3d) As Point2d
            If Not mNormal.IsEqualTo(Vector3d.ZAxis) Then p = p.TransformBy(Matrix3d.WorldToPlane(mNormal))
            Return New Point2d(p.X, p.Y)
        End Function
        ''' <summary>The arc of segment i: its middle lies at bulge × half-chord to the right of the chord.</summary>
        Private Function ArcOf(i As Integer) As CircularArc3d
            Dim a = SegmentStart(i), b = SegmentEnd(i), bulge = mVertices(i).Bulge
            Dim dx = b.X - a.X, dy = b.Y - a.Y, c = Math.Sqrt(dx * dx + dy * dy)
            Dim s = bulge * c / 2
            Dim middle As New Point2d((a.X + b.X) / 2 + s * dy / c, (a.Y + b.Y) / 2 - s * dx / c)
            Return New CircularArc3d(ToWorld(a), ToWorld(middle), ToWorld(b))
        End Function
        Private Function IsArc(i As Integer) As Boolean
            Return mVertices(i).Bulge <> 0 AndAlso Not SegmentStart(i).IsEqualTo(SegmentEnd(i))
        End Function

        Friend Overrides Function Segments() As List(Of Curve3d)
            Dim list As New List(Of Curve3d)
            For i = 0 To SegmentCount - 1
                If IsArc(i) Then
                    list.Add(ArcOf(i))
                ElseIf Not SegmentStart(i).IsEqualTo(SegmentEnd(i)) Then
                    list.Add(New LineSegment3d(ToWorld(SegmentStart(i)), ToWorld(SegmentEnd(i))))
                End If
            Next
            Return list
        End Function
        Public Overrides Function GetClosestPointTo(givenPoint As Point3d, extend As Boolean) As Point3d
            If Segments().Count = 0 Then Return StartPoint
            Return MyBase.GetClosestPointTo(givenPoint, extend)
        End Function

        ''' <summary>One polyline primitive when straight (closed: back to the first point), else a line or an arc per segment.</summary>
        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            If mVertices.Count = 0 Then Return True
            If Not Enumerable.Range(0, SegmentCount).Any(Function(i) IsArc(i)) Then
                Dim points As New Point3dCollection()
                For i = 0 To mVertices.Count - 1
                    points.Add(GetPoint3dAt(i))
                Next
                If Closed AndAlso mVertices.Count > 1 Then points.Add(GetPoint3dAt(0))
                wd.Geometry.Polyline(points, mNormal, IntPtr.Zero)
                Return True
            End If
            For i = 0 To SegmentCount - 1
                If IsArc(i) Then
                    Dim arc = ArcOf(i)
                    wd.Geometry.CircularArc(arc.Center, arc.Radius, arc.Normal, arc.Center.GetVectorTo(arc.StartPoint), arc.EndAngle - arc.StartAngle, ArcType.ArcSimple)
                Else
                    wd.Geometry.WorldLine(ToWorld(SegmentStart(i)), ToWorld(SegmentEnd(i)))
                End If
            Next
            Return True
        End Function

        Protected Friend Overrides Function ComputeExtents() As Extents3d
            Dim points As New List(Of Point3d)
            For i = 0 To mVertices.Count - 1
                points.Add(GetPoint3dAt(i))
            Next
            For i = 0 To SegmentCount - 1
                If IsArc(i) Then
                    Dim arc = ArcOf(i)
                    For Each v In {Vector3d.XAxis, Vector3d.YAxis, -Vector3d.XAxis, -Vector3d.YAxis}
                        Dim q = arc.Center + arc.Radius * v
                        If arc.IsOn(q) Then points.Add(q)
                    Next
                End If
            Next
            Return Extents3d.Around(points)
        End Function

        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            Dim points = Enumerable.Range(0, mVertices.Count).Select(Function(i) GetPoint3dAt(i).TransformBy(transform)).ToList()
            Dim x = Vector3d.XAxis.TransformBy(transform), y = Vector3d.YAxis.TransformBy(transform), z = Vector3d.ZAxis.TransformBy(transform)
            Dim mirrored = x.CrossProduct(y).DotProduct(z) < 0
            mNormal = mNormal.TransformBy(transform).GetNormal()
            For i = 0 To points.Count - 1
                Dim p = points(i)
                If Not mNormal.IsEqualTo(Vector3d.ZAxis) Then p = p.TransformBy(Matrix3d.WorldToPlane(mNormal))
                If i = 0 Then Elevation = p.Z
                Dim v = mVertices(i)
                v.Point = New Point2d(p.X, p.Y)
                If mirrored Then v.Bulge = -v.Bulge
                mVertices(i) = v
            Next
        End Sub

        ''' <summary>Lines for straight segments; an arc segment becomes a one-segment polyline (there is no Arc entity here).</summary>
        Protected Friend Overrides Sub SubExplode(entitySet As DBObjectCollection)
            For i = 0 To SegmentCount - 1
                Dim piece As Entity
                ' AutoCAD's explode of a lightweight polyline gives Arc entities for bulged
                ' segments. This stub gives one-segment Polyline entities carrying the same bulge
                ' instead.
                If IsArc(i) Then
                    Dim pl As New Polyline With {.Normal = mNormal, .Elevation = Elevation}
                    pl.AddVertexAt(0, SegmentStart(i), mVertices(i).Bulge, 0, 0)
                    pl.AddVertexAt(1, SegmentEnd(i), 0, 0, 0)
                    piece = pl
                Else
                    piece = New Line(ToWorld(SegmentStart(i)), ToWorld(SegmentEnd(i))) With {.Normal = mNormal}
                End If
                CopyPropertiesTo(piece)
                entitySet.Add(piece)
            Next
        End Sub

        Protected Friend Overrides Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
            If Has(snapMode, ObjectSnapModes.ModeEnd) Then
                For i = 0 To mVertices.Count - 1
                    snapPoints.Add(GetPoint3dAt(i))
                Next
            End If
            If Has(snapMode, ObjectSnapModes.ModeMid) Then
                For Each seg In Segments()
                    Dim arc = TryCast(seg, CircularArc3d)
                    snapPoints.Add(If(arc Is Nothing, DirectCast(seg, LineSegment3d).MidPoint, arc.EvaluatePoint((arc.StartAngle + arc.EndAngle) / 2)))
                Next
            End If
            If Has(snapMode, ObjectSnapModes.ModeNear) AndAlso mVertices.Count > 0 Then snapPoints.Add(GetClosestPointTo(pickPoint, False))
        End Sub
    End Class

    Public Class Circle
        Inherits Curve
        Private mNormal As Vector3d = Vector3d.ZAxis

        Public Sub New(center As Point3d, normal As Vector3d, radius As Double)
            Me.Center = center
            mNormal = normal.GetNormal()
            Me.Radius = radius
        End Sub

        Public Property Center As Point3d
        Public Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value.GetNormal()
            End Set
        End Property
        Public Property Radius As Double
        ''' <summary>The point at angle 0 (start and end of a circle).</summary>
        Public Overrides Property StartPoint As Point3d
            Get
                Return Center + Radius * PlaneXAxis(mNormal)
            End Get
            Set(value As Point3d)
                Throw New Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property
        Public Overrides Property EndPoint As Point3d
            Get
                Return StartPoint
            End Get
            Set(value As Point3d)
                Throw New Runtime.Exception(ErrorStatus.NotApplicable)
            End Set
        End Property

        Friend Overrides Function Segments() As List(Of Curve3d)
            Return New List(Of Curve3d) From {New CircularArc3d(Center, mNormal, PlaneXAxis(mNormal), Radius, 0, 2 * Math.PI)}
        End Function
        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            wd.Geometry.Circle(Center, Radius, mNormal)
            Return True
        End Function
        Protected Friend Overrides Function ComputeExtents() As Extents3d
            ' Normal is ignored here: the box is always ±Radius in X and Y with no depth in Z.
            ' AutoCAD's extents follow the circle's actual plane, so they agree only when Normal
            ' is parallel to Z.
            Dim r As New Vector3d(Radius, Radius, 0)
            Return New Extents3d(Center - r, Center + r)
        End Function
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            Radius *= PlaneXAxis(mNormal).TransformBy(transform).Length
            Center = Center.TransformBy(transform)
            mNormal = mNormal.TransformBy(transform).GetNormal()
        End Sub
        Protected Friend Overrides Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
            If Has(snapMode, ObjectSnapModes.ModeCenter) Then snapPoints.Add(Center)
            If Has(snapMode, ObjectSnapModes.ModeQuad) Then
                Dim x = PlaneXAxis(mNormal), y = mNormal.CrossProduct(x)
                For Each v In {x, y, -x, -y}
                    snapPoints.Add(Center + Radius * v)
                Next
            End If
            If Has(snapMode, ObjectSnapModes.ModeNear) Then snapPoints.Add(GetClosestPointTo(pickPoint, False))
        End Sub
    End Class

    Public Class DBPoint
        Inherits Entity

        Public Sub New(position As Point3d)
            Me.Position = position
        End Sub
        Public Property Position As Point3d

        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            wd.Geometry.Point(Position)
            Return True
        End Function
        Protected Friend Overrides Function ComputeExtents() As Extents3d
            Return New Extents3d(Position, Position)
        End Function
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            Position = Position.TransformBy(transform)
        End Sub
        Protected Friend Overrides Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
            If Has(snapMode, ObjectSnapModes.ModeNode) Then snapPoints.Add(Position)
        End Sub
    End Class

    ''' <summary>Single-line text. Font model: each character 0.6 × Height × WidthFactor wide, Height high.</summary>
    Public Class DBText
        Inherits Entity
        Private Const CharacterWidth As Double = 0.6
        Private mPosition As Point3d
        Private mTextString As String = ""
        Private mNormal As Vector3d = Vector3d.ZAxis

        Public Sub New()
        End Sub

        ''' <summary>The start of the baseline; for aligned text it follows from AlignmentPoint.</summary>
        Public Property Position As Point3d
            Get
                Return BaselineStart()
            End Get
            Set(value As Point3d)
                mPosition = value
            End Set
        End Property
        Public Property AlignmentPoint As Point3d
        Public Property Height As Double = 0.2
        Public Property WidthFactor As Double = 1
        Public Property Rotation As Double
        Public Property Oblique As Double
        Public Property TextString As String
            Get
                Return mTextString
            End Get
            Set(value As String)
                mTextString = If(value, "")
            End Set
        End Property
        Public Property TextStyleId As ObjectId
        Public Property HorizontalMode As TextHorizontalMode = TextHorizontalMode.TextLeft
        Public Property VerticalMode As TextVerticalMode = TextVerticalMode.TextBase
        Public Property Normal As Vector3d
            Get
                Return mNormal
            End Get
            Set(value As Vector3d)
                mNormal = value.GetNormal()
            End Set
        End Property
        Public ReadOnly Property IsDefaultAlignment As Boolean
            Get
                Return HorizontalMode = TextHorizontalMode.TextLeft AndAlso VerticalMode = TextVerticalMode.TextBase
            End Get
        End Property

        Friend Overrides Sub OnAddedToDatabase()
            MyBase.OnAddedToDatabase()
            If TextStyleId.IsNull Then
                Dim standard = Database.TextStyleTableInternal.Find("Standard")
                If standard IsNot Nothing Then TextStyleId = standard.Id
            End If
        End Sub
        Friend Sub CopyTextFrom(other As DBText)
            mPosition = other.mPosition
            AlignmentPoint = other.AlignmentPoint
            Height = other.Height
            WidthFactor = other.WidthFactor
            Rotation = other.Rotation
            Oblique = other.Oblique
            mTextString = other.mTextString
            TextStyleId = other.TextStyleId
            HorizontalMode = other.HorizontalMode
            VerticalMode = other.VerticalMode
            mNormal = other.mNormal
            other.CopyPropertiesTo(Me)
        End Sub

        Private ReadOnly Property Direction As Vector3d
            Get
                Return New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            End Get
        End Property
        Private ReadOnly Property Up As Vector3d
            Get
                Return New Vector3d(-Math.Sin(Rotation), Math.Cos(Rotation), 0)
            End Get
        End Property
        Friend ReadOnly Property Width As Double
            Get
                Return CharacterWidth * Height * WidthFactor * mTextString.Length
            End Get
        End Property
        Private Function BaselineStart() As Point3d
            If IsDefaultAlignment Then Return mPosition
            Dim dx = 0.0, dy = 0.0
            Select Case HorizontalMode
                Case TextHorizontalMode.TextMid
                    dx = Width / 2
            End Select
            Select Case VerticalMode
                Case TextVerticalMode.TextVerticalMid
                    dy = Height / 2
                Case Else
                    If HorizontalMode = TextHorizontalMode.TextMid Then dy = Height / 2
            End Select
            Return AlignmentPoint - dx * Direction - dy * Up
        End Function

        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            wd.Geometry.Text(BaselineStart(), mNormal, Direction, Height, WidthFactor, Oblique, DrawnText())
            Return True
        End Function
        Friend Overridable Function DrawnText() As String
            Return mTextString
        End Function
        Protected Friend Overrides Function ComputeExtents() As Extents3d
            Dim p = BaselineStart(), w = CharacterWidth * Height * WidthFactor * DrawnText().Length
            Return Extents3d.Around({p, p + w * Direction, p + Height * Up, p + w * Direction + Height * Up})
        End Function
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            Dim d = Direction.TransformBy(transform)
            mPosition = mPosition.TransformBy(transform)
            AlignmentPoint = AlignmentPoint.TransformBy(transform)
            Rotation = Math.Atan2(d.Y, d.X)
            If Rotation < 0 Then Rotation += 2 * Math.PI
            Height *= d.Length
            mNormal = mNormal.TransformBy(transform).GetNormal()
        End Sub
        Protected Friend Overrides Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
            If Has(snapMode, ObjectSnapModes.ModeIns) Then snapPoints.Add(If(IsDefaultAlignment, mPosition, AlignmentPoint))
        End Sub
    End Class

    Public Class AttributeReference
        Inherits DBText

        Public Sub New()
        End Sub
        Public Property Tag As String = ""

        ''' <summary>Takes the definition's tag, text and text properties, placed by blockTransform.</summary>
        Public Sub SetAttributeFromBlock(attributeDefinition As AttributeDefinition, blockTransform As Matrix3d)
            CopyTextFrom(attributeDefinition)
            Tag = attributeDefinition.Tag
            SubTransformBy(blockTransform)
        End Sub
    End Class

    Public Class AttributeDefinition
        Inherits DBText

        Public Sub New()
        End Sub
        Public Property Tag As String = ""

        ''' <summary>A definition shows its tag.</summary>
        Friend Overrides Function DrawnText() As String
            Return Tag
        End Function
    End Class

    Public Class AttributeCollection
        Inherits RXObject
        Implements IEnumerable
        Private ReadOnly mOwner As BlockReference

        Friend Sub New(owner As BlockReference)
            mOwner = owner
        End Sub
        Private ReadOnly Property Items As List(Of AttributeReference)
            Get
                Return mOwner.Attributes.Where(Function(a) Not a.IsErased).ToList()
            End Get
        End Property
        Public Function AppendAttribute(attributeToAdd As AttributeReference) As ObjectId
            mOwner.AddOwned(attributeToAdd)
            Return attributeToAdd.Id
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As ObjectId
            Get
                Return Items(index).Id
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.Select(Function(a) a.Id).ToArray().GetEnumerator()
        End Function
    End Class

    ''' <summary>An insertion of a block definition; draws and explodes into the definition's entities placed by BlockTransform.</summary>
    Public Class BlockReference
        Inherits Entity
        Private mAttributes As New List(Of AttributeReference)

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            Me.BlockTableRecord = blockTableRecord
        End Sub

        Public Property Position As Point3d
        Public Property BlockTableRecord As ObjectId
        Public Property Rotation As Double
        Public Property ScaleFactors As Scale3d = New Scale3d(1, 1, 1)
        ''' <summary>The name of the block definition.</summary>
        Public ReadOnly Property Name As String
            Get
                Dim btr = Definition
                Return If(btr Is Nothing, "", btr.Name)
            End Get
        End Property
        Public ReadOnly Property BlockTransform As Matrix3d
            Get
                Dim s = New Matrix3d(New Double() {ScaleFactors.X, 0, 0, 0, 0, ScaleFactors.Y, 0, 0, 0, 0, ScaleFactors.Z, 0, 0, 0, 0, 1})
                Dim origin = If(Definition Is Nothing, Point3d.Origin, Definition.Origin)
                ' The rotation is always about the world Z axis, since this stub has no Normal.
                ' AutoCAD's BlockTransform also applies the reference's Normal.
                Return Matrix3d.Displacement(Point3d.Origin.GetVectorTo(Position)) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * s * Matrix3d.Displacement(origin.GetVectorTo(Point3d.Origin))
            End Get
        End Property
        Public ReadOnly Property AttributeCollection As AttributeCollection
            Get
                Return New AttributeCollection(Me)
            End Get
        End Property

        Friend ReadOnly Property Attributes As List(Of AttributeReference)
            Get
                Return mAttributes
            End Get
        End Property
        Private ReadOnly Property Definition As BlockTableRecord
            Get
                Return TryCast(BlockTableRecord.Target, BlockTableRecord)
            End Get
        End Property
        ''' <summary>Copies of the definition's entities (attribute definitions skipped), placed by BlockTransform.</summary>
        Private Function PlacedCopies() As List(Of Entity)
            Dim result As New List(Of Entity)
            If Definition Is Nothing Then Return result
            Dim m = BlockTransform
            For Each e In Definition.Entities.ToArray()
                If e.IsErased OrElse TypeOf e Is AttributeDefinition Then Continue For
                Dim copy = DirectCast(e.Clone(), Entity)
                copy.SubTransformBy(m)
                result.Add(copy)
            Next
            Return result
        End Function

        Protected Friend Overrides Sub SubExplode(entitySet As DBObjectCollection)
            For Each e In PlacedCopies()
                entitySet.Add(e)
            Next
        End Sub
        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            For Each e In PlacedCopies()
                e.WorldDraw(wd)
            Next
            For Each a In mAttributes.ToArray()
                If Not a.IsErased Then a.WorldDraw(wd)
            Next
            Return True
        End Function
        Protected Friend Overrides Function ComputeExtents() As Extents3d
            Dim points As New List(Of Point3d) From {Position}
            For Each e In PlacedCopies().Concat(mAttributes.Where(Function(a) Not a.IsErased))
                Try
                    Dim x = e.GeometricExtents
                    points.Add(x.MinPoint)
                    points.Add(x.MaxPoint)
                Catch ex As Runtime.Exception
                End Try
            Next
            Return Extents3d.Around(points)
        End Function
        ''' <summary>Moves the insertion and its attributes (each through TransformBy, so their overrules run).</summary>
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            Dim c = Math.Cos(Rotation), s = Math.Sin(Rotation)
            Dim u = (ScaleFactors.X * New Vector3d(c, s, 0)).TransformBy(transform)
            Dim v = (ScaleFactors.Y * New Vector3d(-s, c, 0)).TransformBy(transform)
            Dim w = (ScaleFactors.Z * Vector3d.ZAxis).TransformBy(transform)
            Position = Position.TransformBy(transform)
            Rotation = Math.Atan2(u.Y, u.X)
            If Rotation < 0 Then Rotation += 2 * Math.PI
            Dim sy = If(u.CrossProduct(v).Z < 0, -v.Length, v.Length)
            ScaleFactors = New Scale3d(u.Length, sy, If(ScaleFactors.Z < 0, -w.Length, w.Length))
            For Each a In mAttributes.ToArray()
                a.TransformBy(transform)
            Next
        End Sub
        ''' <summary>Deep clones the reference, then its attributes into the copy.</summary>
        Protected Friend Overrides Function SubDeepClone(ownerObject As DBObject, idMap As IdMapping, isPrimary As Boolean) As DBObject
            Dim copy = MyBase.SubDeepClone(ownerObject, idMap, isPrimary)
            For Each a In mAttributes.ToArray()
                If Not a.IsErased Then a.DeepClone(copy, idMap, False)
            Next
            Return copy
        End Function
        Protected Friend Overrides Sub SubGetObjectSnapPoints(snapMode As ObjectSnapModes, pickPoint As Point3d, lastPoint As Point3d, snapPoints As Point3dCollection)
            If Has(snapMode, ObjectSnapModes.ModeIns) Then snapPoints.Add(Position)
        End Sub

        Friend Overrides Sub AddOwned(obj As DBObject)
            If Database IsNot Nothing Then Database.AddObject(obj, Me)
            mAttributes.Add(DirectCast(obj, AttributeReference))
        End Sub
        Friend Overrides Sub RemoveOwned(obj As DBObject)
            mAttributes.Remove(TryCast(obj, AttributeReference))
        End Sub
        Friend Overrides Sub ClearOwned()
            mAttributes.Clear()
        End Sub
    End Class

    ''' <summary>A dimension drawn as lines and its text (the measurement where DimensionText is empty or holds "&lt;&gt;").</summary>
    Public MustInherit Class Dimension
        Inherits Entity
        Private mDimensionText As String = ""

        Public Property DimensionText As String
            Get
                Return mDimensionText
            End Get
            Set(value As String)
                mDimensionText = If(value, "")
            End Set
        End Property
        Public Property DimensionStyle As ObjectId
        Public ReadOnly Property Measurement As Double
            Get
                Return Measure()
            End Get
        End Property

        Friend MustOverride Function Measure() As Double
        ''' <summary>The dimension's lines as point pairs, dimension line last.</summary>
        Friend MustOverride Function Lines() As List(Of Point3d())
        Friend MustOverride ReadOnly Property TextPoint As Point3d
        Friend Overridable ReadOnly Property TextDirection As Vector3d
            Get
                Dim last = Lines().Last()
                Dim d = last(0).GetVectorTo(last(1))
                Return If(d.IsZeroLength(), Vector3d.XAxis, d.GetNormal())
            End Get
        End Property
        Friend Function DisplayedText() As String
            Dim measured = WorldGeometry.Num(Measure())
            If mDimensionText = "" Then Return measured
            Return mDimensionText.Replace("<>", measured)
        End Function

        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            ' Only straight extension and dimension lines are drawn, with no arrowheads or ticks
            ' as AutoCAD draws from the dimension style.
            For Each l In Lines()
                wd.Geometry.WorldLine(l(0), l(1))
            Next
            ' The text height is fixed at 2.5 and DimensionStyle is never read. AutoCAD takes the
            ' text size and formatting from the dimension style.
            wd.Geometry.Text(TextPoint, Vector3d.ZAxis, TextDirection, 2.5, 1, 0, DisplayedText())
            Return True
        End Function
        Protected Friend Overrides Function ComputeExtents() As Extents3d
            Return Extents3d.Around(Lines().SelectMany(Function(l) l).Concat({TextPoint}))
        End Function
        Protected Shared Function Midpoint(a As Point3d, b As Point3d) As Point3d
            Return a + 0.5 * a.GetVectorTo(b)
        End Function
    End Class

    Public Class RotatedDimension
        Inherits Dimension

        Public Sub New(rotation As Double, line1Point As Point3d, line2Point As Point3d, dimLinePoint As Point3d, dimText As String, dimStyle As ObjectId)
            Me.Rotation = rotation
            XLine1Point = line1Point
            XLine2Point = line2Point
            Me.DimLinePoint = dimLinePoint
            DimensionText = dimText
            DimensionStyle = dimStyle
        End Sub
        Public Property Rotation As Double
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d

        Private ReadOnly Property Direction As Vector3d
            Get
                Return New Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)
            End Get
        End Property
        Private Function OnDimLine(p As Point3d) As Point3d
            Return DimLinePoint + DimLinePoint.GetVectorTo(p).DotProduct(Direction) * Direction
        End Function
        ''' <summary>The distance between the two points along the rotation direction.</summary>
        Friend Overrides Function Measure() As Double
            Return Math.Abs(XLine1Point.GetVectorTo(XLine2Point).DotProduct(Direction))
        End Function
        Friend Overrides Function Lines() As List(Of Point3d())
            Dim a = OnDimLine(XLine1Point), b = OnDimLine(XLine2Point)
            Return New List(Of Point3d()) From {New Point3d() {XLine1Point, a}, New Point3d() {XLine2Point, b}, New Point3d() {a, b}}
        End Function
        Friend Overrides ReadOnly Property TextPoint As Point3d
            Get
                Return Midpoint(OnDimLine(XLine1Point), OnDimLine(XLine2Point))
            End Get
        End Property
        Friend Overrides ReadOnly Property TextDirection As Vector3d
            Get
                Return Direction
            End Get
        End Property
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            Dim d = Direction.TransformBy(transform)
            XLine1Point = XLine1Point.TransformBy(transform)
            XLine2Point = XLine2Point.TransformBy(transform)
            DimLinePoint = DimLinePoint.TransformBy(transform)
            Rotation = Math.Atan2(d.Y, d.X)
        End Sub
    End Class

    Public Class AlignedDimension
        Inherits Dimension

        Public Sub New()
        End Sub
        Public Sub New(xLine1Point As Point3d, xLine2Point As Point3d, dimLinePoint As Point3d, dimText As String, dimStyle As ObjectId)
            Me.XLine1Point = xLine1Point
            Me.XLine2Point = xLine2Point
            Me.DimLinePoint = dimLinePoint
            DimensionText = dimText
            DimensionStyle = dimStyle
        End Sub
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d

        ''' <summary>The distance between the two points.</summary>
        Friend Overrides Function Measure() As Double
            Return XLine1Point.DistanceTo(XLine2Point)
        End Function
        Private Function Offset() As Vector3d
            Dim along = XLine1Point.GetVectorTo(XLine2Point)
            Dim d = If(along.IsZeroLength(), Vector3d.XAxis, along.GetNormal())
            Dim w = XLine1Point.GetVectorTo(DimLinePoint)
            Return w - w.DotProduct(d) * d
        End Function
        Friend Overrides Function Lines() As List(Of Point3d())
            Dim o = Offset()
            Return New List(Of Point3d()) From {New Point3d() {XLine1Point, XLine1Point + o}, New Point3d() {XLine2Point, XLine2Point + o}, New Point3d() {XLine1Point + o, XLine2Point + o}}
        End Function
        Friend Overrides ReadOnly Property TextPoint As Point3d
            Get
                Return Midpoint(XLine1Point, XLine2Point) + Offset()
            End Get
        End Property
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            XLine1Point = XLine1Point.TransformBy(transform)
            XLine2Point = XLine2Point.TransformBy(transform)
            DimLinePoint = DimLinePoint.TransformBy(transform)
        End Sub
    End Class

    Public Class ArcDimension
        Inherits Dimension

        Public Sub New()
        End Sub
        Public Sub New(centerPoint As Point3d, xLine1Point As Point3d, xLine2Point As Point3d, arcPoint As Point3d, dimText As String, dimStyle As ObjectId)
            Me.CenterPoint = centerPoint
            Me.XLine1Point = xLine1Point
            Me.XLine2Point = xLine2Point
            Me.ArcPoint = arcPoint
            DimensionText = dimText
            DimensionStyle = dimStyle
        End Sub
        Public Property CenterPoint As Point3d
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property ArcPoint As Point3d

        Private Function AngleOf(p As Point3d) As Double
            Dim v = CenterPoint.GetVectorTo(p)
            Return Math.Atan2(v.Y, v.X)
        End Function
        ''' <summary>Start angle and counterclockwise sweep of the arc from XLine1Point to XLine2Point through ArcPoint's side.</summary>
        Private Sub Span(ByRef start As Double, ByRef sweep As Double)
            Dim a1 = AngleOf(XLine1Point), a2 = AngleOf(XLine2Point), ap = AngleOf(ArcPoint)
            Dim ccw = Positive(a2 - a1)
            If Positive(ap - a1) <= ccw Then
                start = a1
                sweep = ccw
            Else
                start = a2
                sweep = 2 * Math.PI - ccw
            End If
        End Sub
        Private Shared Function Positive(a As Double) As Double
            While a < 0
                a += 2 * Math.PI
            End While
            While a >= 2 * Math.PI
                a -= 2 * Math.PI
            End While
            Return a
        End Function
        ''' <summary>The arc length at the radius of XLine1Point.</summary>
        Friend Overrides Function Measure() As Double
            Dim start, sweep As Double
            Span(start, sweep)
            Return sweep * CenterPoint.DistanceTo(XLine1Point)
        End Function
        Private Function AtArc(p As Point3d) As Point3d
            Dim v = CenterPoint.GetVectorTo(p)
            Return If(v.IsZeroLength(), p, CenterPoint + CenterPoint.DistanceTo(ArcPoint) * v.GetNormal())
        End Function
        Friend Overrides Function Lines() As List(Of Point3d())
            Return New List(Of Point3d()) From {New Point3d() {XLine1Point, AtArc(XLine1Point)}, New Point3d() {XLine2Point, AtArc(XLine2Point)}}
        End Function
        Friend Overrides ReadOnly Property TextPoint As Point3d
            Get
                Return ArcPoint
            End Get
        End Property
        Protected Friend Overrides Function SubWorldDraw(wd As WorldDraw) As Boolean
            Dim start, sweep As Double
            Span(start, sweep)
            wd.Geometry.CircularArc(CenterPoint, CenterPoint.DistanceTo(ArcPoint), Vector3d.ZAxis, New Vector3d(Math.Cos(start), Math.Sin(start), 0), sweep, ArcType.ArcSimple)
            Return MyBase.SubWorldDraw(wd)
        End Function
        Protected Friend Overrides Sub SubTransformBy(transform As Matrix3d)
            CenterPoint = CenterPoint.TransformBy(transform)
            XLine1Point = XLine1Point.TransformBy(transform)
            XLine2Point = XLine2Point.TransformBy(transform)
            ArcPoint = ArcPoint.TransformBy(transform)
        End Sub
    End Class

End Namespace
