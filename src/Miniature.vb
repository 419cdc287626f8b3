Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD

''' <summary>
''' Builds a scaled copy of a rebar's local dimension texts that fits, centered, inside an inner box
''' inset by Gap_ud from the outer box. The objects in DBObjects are clones owned by this miniature
''' and disposed with it.
''' </summary>
Public Class Miniature
    Implements IDisposable

    Private mBoundingBox As BoundingBox
    Private mGap_ud As Double
    Private mInnerBoundingBox As BoundingBox
    Private mDBObjects As DBObjectCollection
    Private mRebar As Rebar
    Private mIsValid As Boolean


    Public ReadOnly Property BoundingBox As BoundingBox
        Get
            Return mBoundingBox
        End Get
    End Property

    Public ReadOnly Property Gap_ud As Double
        Get
            Return mGap_ud
        End Get
    End Property

    Public ReadOnly Property InnerBoundingBox As BoundingBox
        Get
            Return mInnerBoundingBox
        End Get
    End Property


    Public ReadOnly Property DBObjects As DBObjectCollection
        Get
            Return mDBObjects
        End Get
    End Property

    Public ReadOnly Property Rebar As Rebar
        Get
            Return mRebar
        End Get
    End Property

    Public ReadOnly Property IsValid As Boolean
        Get
            Return mIsValid
        End Get
    End Property

    ''' <summary>
    ''' Creates a new  instance of the <see cref="Miniature"/> class.
    ''' </summary>
    ''' <param name="rebar">The <see cref="Rebar"/>: the rebar of which we want to create a miniature.</param>
    ''' <param name="outerBoundingBox">The <see cref="BoundingBox"/>: the outer bounding box.</param>
    ''' <param name="gap_ud">The gap between outerBoundingBox and innerBoundingBox.</param>
    Friend Sub New(ByVal rebar As Rebar, outerBoundingBox As BoundingBox, gap_ud As Double)

        ' Needs a rebar and a valid outer box. Otherwise IsValid is false and DBObjects stays
        ' Nothing.
        If rebar IsNot Nothing And outerBoundingBox.IsValid Then


            'Calculates the bounding box
            Dim tlPoint As Geometry.Point3d = outerBoundingBox.TopLeftCorner
            Dim bDir As Geometry.Vector3d = outerBoundingBox.TopLeftCorner.GetVectorTo(outerBoundingBox.TopRightCorner).GetNormal()
            Dim hDir As Geometry.Vector3d = bDir.GetPerpendicularVector()
            Dim base_ud As Double
            Dim height_ud As Double

            ' The inset moves gap_ud along the base and gap_ud toward the bottom, matching how
            ' BoundingBox places its bottom corners. Outer base 100, height 40 and gap 5 give an
            ' inner box of 90 by 30.
            Dim smallTopLeftPoint As Geometry.Point3d = tlPoint + gap_ud * bDir - gap_ud * hDir
            base_ud = outerBoundingBox.Base_ud - 2 * gap_ud
            height_ud = outerBoundingBox.Height_ud - 2 * gap_ud
            Dim smallBoundingBox As New BoundingBox(smallTopLeftPoint, outerBoundingBox.Angle_rad, base_ud, height_ud)

            ' A gap of half the smaller side or more gives a non-positive inner size. The
            ' miniature is then invalid and none of its properties are assigned.
            If Not smallBoundingBox.IsValid Then
                mIsValid = False
                Exit Sub
            End If

            mRebar = rebar
            mBoundingBox = outerBoundingBox
            mGap_ud = gap_ud
            mInnerBoundingBox = smallBoundingBox

            SetMe()
        Else
            mIsValid = False
        End If

    End Sub

    ''' <summary>
    ''' Text height depends on the scale, and the scale depends on the extents, which include the
    ''' text. Two rebar copies refine the scale. The first is measured with the text height for the
    ''' rebar's own scale, and the second with the height for the first result. A third copy, using
    ''' the height for the second result, is the one fitted and recorded.
    ''' </summary>
    Private Sub setMe()


        Dim rebarVector As Geometry.Vector3d = getRebarVector(Me.Rebar)
        Dim targetVector As Geometry.Vector3d = InnerBoundingBox.TopLeftCorner.GetVectorTo(InnerBoundingBox.TopRightCorner).GetNormal()
        Dim fScale As Double = Options.Current.ScaleForBendingSchedule


        'Create a copy of the rebar just to use its local dimensions
        Dim rebar2 As New Rebar(Me.Rebar.Database, Me.Rebar.CenterLine, Me.Rebar.OverruledCenterLine, rebarVector, Me.Rebar.Diameter_ud, False, Rebar.Modality.Thin, fScale, Me.Rebar.HideData, Me.Rebar.SpecialEnd1Type, Me.Rebar.SpecialEnd2Type)
        rebar2.LocalDimensionList.TextHeight_ud = Options.Current.BendingSchedule.LocalDimensionTextHeight_ud(Me.Rebar.Scale)

        'Rotates the just created list of db objects
        Dim angle_rad As Double = Utility.AngleFromVaToVb(rebarVector, Vector3d.XAxis)
        Dim basePointOfRotation As Point3d = Me.Rebar.OverruledCenterLine.VerticeInitial
        RotateDBObjects(rebar2.DBObjectCollection, angle_rad, basePointOfRotation)

        'Calculates the scale factor based on the smaller dimension
        Dim factor As Double = GetScaleFactor(rebar2.DBObjectCollection, InnerBoundingBox)

        'Scales the list
        Dim newScale As Double = fScale / factor

        'Create a copy of the rebar just to use its local dimensions
        Dim rebar3 As New Rebar(Me.Rebar.Database, Me.Rebar.CenterLine, Me.Rebar.OverruledCenterLine, rebarVector, Me.Rebar.Diameter_ud, False, Rebar.Modality.Thin, fScale, Me.Rebar.HideData, Me.Rebar.SpecialEnd1Type, Me.Rebar.SpecialEnd2Type)
        rebar3.LocalDimensionList.TextHeight_ud = Options.Current.BendingSchedule.LocalDimensionTextHeight_ud(newScale)
        RotateDBObjects(rebar3.DBObjectCollection, angle_rad, basePointOfRotation)

        'Calculates the scale factor based on the smaller dimension
        Dim factor3 As Double = GetScaleFactor(rebar3.DBObjectCollection, InnerBoundingBox)

        'Scales the list
        Dim newScale3 As Double = fScale / factor3

        ' Create a copy of the rebar just to use its local dimensions
        ' this copy will be scaled and placed inside. This will be the one that we record into mDBObject
        Dim rebar4 As New Rebar(Me.Rebar.Database, Me.Rebar.CenterLine, Me.Rebar.OverruledCenterLine, rebarVector, Me.Rebar.Diameter_ud, False, Rebar.Modality.Thin, fScale, Me.Rebar.HideData, Me.Rebar.SpecialEnd1Type, Me.Rebar.SpecialEnd2Type)
        rebar4.LocalDimensionList.TextHeight_ud = Options.Current.BendingSchedule.LocalDimensionTextHeight_ud(newScale3)
        Dim firstText As DBText = CType(rebar4.LocalDimensionList.DBObjectCollection(0), DBText)

        ' Rotates, Scales, and moves the list of dbobjects for recording
        RotateDBObjects(rebar4.DBObjectCollection, angle_rad, basePointOfRotation)

        Dim factor4 As Double = GetScaleFactor(rebar4.DBObjectCollection, InnerBoundingBox)
        ' Scaling about the origin is fine because the final move sets the position.
        ScaleDBObjects(rebar4.DBObjectCollection, factor4, Geometry.Point3d.Origin)

        'Gets the basepoint and the extents
        Dim basePoint As Geometry.Point3d = GetBasePoint(rebar4.DBObjectCollection)
        ' Width and height are read before the last rotation, while the copy is still aligned with
        ' X. They therefore compare directly with the box's base and height.
        Dim extents As Extents3d = GetExtents(rebar4.DBObjectCollection)

        'Gets the target point
        Dim targetPoint As Point3d = GetTargetPoint(extents.MaxPoint.X - extents.MinPoint.X, extents.MaxPoint.Y - extents.MinPoint.Y, InnerBoundingBox)

        ' rotates further because the last rotation is inaccurate
        Dim angle_rad2 As Double = zalranex.AutoRebar.Utility.AngleFromVaToVb(Vector3d.XAxis, targetVector)
        RotateDBObjects(rebar4.DBObjectCollection, angle_rad2, basePoint)

        'Moves the list
        Dim displacement As Vector3d = basePoint.GetVectorTo(targetPoint)
        ' Puts the extents' top left corner on the target point, which centers the copy in the
        ' inner box.
        MoveDBObjects(rebar4.DBObjectCollection, displacement)


        ' Clones are taken before the temporary rebars are disposed, so the recorded objects
        ' outlive them.
        RecordDBObjectsCopy(rebar4.DBObjectCollection)


        rebar2.Dispose()
        rebar3.Dispose()
        rebar4.Dispose()

        mIsValid = True

    End Sub

    ''' <summary>
    ''' Direction of the longest section by Lunghezza; on equal lengths the first one wins. A
    ''' section whose end points coincide yields the X axis instead of a zero vector.
    ''' </summary>
    Private Function getRebarVector(myRebar As Rebar) As Vector3d

        ' Calcola l'angolo di rotazione della barra
        Dim myCenterLine As CenterLine = myRebar.OverruledCenterLine

        ' Prima si determina l'indice della serie
        ' la barra rettilinea lungo la quale ove esistno,
        ' verranno posizionate le quotature delle barre adiacenti

        Dim length_ud As Double = 0.0
        Dim i_ As Integer = 0

        For t1 As Integer = 0 To myCenterLine.Count - 1
            Dim tempLength As Double = myCenterLine(t1).Lunghezza
            If tempLength > length_ud Then
                i_ = t1
                length_ud = tempLength
            End If
        Next

        Dim mySection As Section = myCenterLine(i_)

        Dim myDirection As Geometry.Vector3d

        If mySection.PointInitial.Equals(mySection.PointFinal) Then
            myDirection = Geometry.Vector3d.XAxis
        Else
            myDirection = mySection.PointInitial.GetVectorTo(mySection.PointFinal)
        End If


        getRebarVector = myDirection

    End Function


    ''' <summary>
    ''' Union of the extents of every Entity. Entities whose GeometricExtents throws are skipped,
    ''' and other objects are ignored.
    ''' </summary>
    Private Function GetExtents(myDBObjectCollection As DBObjectCollection) As Extents3d

        Dim myExtents As New Extents3d()
        Dim isFirst As Boolean = True

        For Each dbObj As DBObject In myDBObjectCollection
            If TypeOf dbObj Is Entity Then
                Dim myEntity As Entity = dbObj
                Try
                    If isFirst Then myExtents = myEntity.GeometricExtents Else myExtents.AddExtents(myEntity.GeometricExtents)
                    isFirst = False
                Catch
                End Try
            End If
        Next

        GetExtents = myExtents

    End Function

    ''' <summary>
    ''' Takes the smaller ratio so both sides fit and the proportions are kept. A source of 200 by
    ''' 50 fitted into 90 by 30 gives 0.45 and 0.6, so 0.45. A zero source side gives 1 and does not
    ''' constrain the result.
    ''' </summary>
    Private Function GetScaleFactor(dbObjectCollectionToFit As DBObjectCollection, targetBoundingBox As BoundingBox) As Double

        Dim myExtents As Extents3d = GetExtents(dbObjectCollectionToFit)

        Dim source_base As Double = myExtents.MaxPoint.X - myExtents.MinPoint.X
        Dim source_height As Double = myExtents.MaxPoint.Y - myExtents.MinPoint.Y

        Dim target_base As Double = targetBoundingBox.Base_ud
        Dim target_height As Double = targetBoundingBox.Height_ud

        Dim factor1 As Double

        If source_base <> 0 Then
            factor1 = target_base / source_base
        Else
            factor1 = 1
        End If

        Dim factor2 As Double
        If source_height <> 0 Then
            factor2 = target_height / source_height
        Else
            factor2 = 1
        End If

        GetScaleFactor = Math.Min(factor1, factor2)

    End Function

    ''' <summary>
    ''' Transforms the entities in place. Objects that are not entities are left as they are.
    ''' </summary>
    Private Sub RotateDBObjects(ByRef myDBObjectCollection As DBObjectCollection, rotationAngle As Double, rotationPoint As Point3d)

        ' Ruota gli oggetti puntati dalla collection myDBObjectCollection
        ' myDBObjectCollection : la collezione di oggetti db da ruotare
        ' rotationAngle : l'angolo di rotazione espresso in radianti
        ' rotationPoint : il punto rispetto al quale ruotare

        Dim myMatrix3d As Geometry.Matrix3d = Geometry.Matrix3d.Rotation(rotationAngle, Geometry.Vector3d.ZAxis, rotationPoint)

        For Each dbObj As DBObject In myDBObjectCollection
            If TypeOf dbObj Is Entity Then
                Dim myEntity As Entity = dbObj
                myEntity.TransformBy(myMatrix3d)
            End If
        Next

    End Sub

    Private Sub ScaleDBObjects(ByRef myDBObjectCollection As DBObjectCollection, scaleFactor As Double, basePoint As Point3d)

        ' Scala rispetto a basePoint gli oggetti db puntati dalla collezzione myDBObjectCollection

        Dim myMatrix3d As Geometry.Matrix3d = Geometry.Matrix3d.Scaling(scaleFactor, basePoint)

        For Each dbObj As DBObject In myDBObjectCollection
            If TypeOf dbObj Is Entity Then
                Dim myEntity As Entity = dbObj
                myEntity.TransformBy(myMatrix3d)
            End If
        Next

    End Sub

    Private Sub MoveDBObjects(ByRef myDBObjectCollection As DBObjectCollection, displacement As Vector3d)


        ' Sposta gli oggetti db puntati dalla collezione myDBObjectCollection di displacement

        Dim myMatrix3d As Geometry.Matrix3d = Geometry.Matrix3d.Displacement(displacement)

        For Each dbObj As DBObject In myDBObjectCollection
            If TypeOf dbObj Is Entity Then
                Dim myEntity As Entity = dbObj
                myEntity.TransformBy(myMatrix3d)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Top left corner of the extents in the XY plane, with Z set to zero.
    ''' </summary>
    Private Function GetBasePoint(dbObjectCollection As DBObjectCollection) As Point3d

        Dim myExtents As Extents3d = GetExtents(dbObjectCollection)
        GetBasePoint = New Point3d(myExtents.MinPoint.X, myExtents.MaxPoint.Y, 0.0)

    End Function

    Private Sub RecordDBObjectsCopy(sourceDBObjects As DBObjectCollection)

        ' Cancella quanto presente in mDBObjects e lo sostituisce con copie degli oggetti puntati dalla
        ' collezione sourceDBObjects

        If DBObjects = Nothing Then
            mDBObjects = New DBObjectCollection()
        Else
            DBObjects.Clear()
        End If

        For Each dbObj As DBObject In sourceDBObjects
            DBObjects.Add(dbObj.Clone)
        Next

    End Sub

    ''' <summary>
    ''' Returns where the top left corner of a source of the given size must go to be centered. A
    ''' box of 90 by 30 with a source of 90 by 20 gives offsets 0 and 5, so the point lies 5 from
    ''' the top left corner along the box's height direction. A source larger than the box gives
    ''' negative offsets and a point outside the box.
    ''' </summary>
    Private Function GetTargetPoint(sourceBase As Double, sourceHeigh As Double, targetBoundingBox As BoundingBox) As Point3d

        ' Un boundingBox di base base_ud e altezza height_ud contiene un oggetto che ha base e altezza di
        ' sourceBase e sourceHeigh
        ' Questa funzione restituise il punto intorno al quale traslare l'entità(s)

        Dim base_ud As Double = targetBoundingBox.Base_ud
        Dim height_ud As Double = targetBoundingBox.Height_ud
        Dim betweenBase As Double = (0.5) * (base_ud - sourceBase)
        Dim betweenHeight As Double = (0.5) * (height_ud - sourceHeigh)

        Dim targetTopLeft As Point3d = targetBoundingBox.TopLeftCorner

        Dim targetBaseDirectionNormal As Vector3d = targetTopLeft.GetVectorTo(targetBoundingBox.TopRightCorner).GetNormal()
        Dim targetHeightDirectionNormal As Vector3d = targetTopLeft.GetVectorTo(targetBoundingBox.BottomLeftCorner).GetNormal()

        GetTargetPoint = targetTopLeft + betweenBase * targetBaseDirectionNormal + betweenHeight * targetHeightDirectionNormal

    End Function


#Region "IDisposable Support"

    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the cloned objects this miniature owns; a second call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If DBObjects IsNot Nothing Then
                    For Each dbObj As DBObject In DBObjects
                        dbObj.Dispose()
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
