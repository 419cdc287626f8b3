Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD

''' <summary>
''' A rectangle given by its top left corner, the angle of its base and its two side lengths.
''' Corners and center are derived once in the constructor and never change afterwards.
''' </summary>
Public Class BoundingBox

    Private mTopLeftCorner As Point3d
    Private mTopRightCorner As Point3d
    Private mBottomLeftCorner As Point3d
    Private mBottomRightCorner As Point3d
    Private mAngle_rad As Double
    Private mBase_ud As Double
    Private mHeight_ud As Double
    Private mCenter As Point3d
    Private mIsValid As Boolean


    Public ReadOnly Property TopLeftCorner As Point3d
        Get
            Return mTopLeftCorner
        End Get
    End Property

    Public ReadOnly Property TopRightCorner As Point3d
        Get
            Return mTopRightCorner
        End Get
    End Property

    Public ReadOnly Property BottomLeftCorner As Point3d
        Get
            Return mBottomLeftCorner
        End Get
    End Property

    Public ReadOnly Property BottomRightCorner As Point3d
        Get
            Return mBottomRightCorner
        End Get
    End Property

    Public ReadOnly Property Angle_rad As Double
        Get
            Return mAngle_rad
        End Get
    End Property

    Public ReadOnly Property Base_ud As Double
        Get
            Return mBase_ud
        End Get
    End Property

    Public ReadOnly Property Height_ud As Double
        Get
            Return mHeight_ud
        End Get
    End Property


    Public ReadOnly Property IsValid As Boolean
        Get
            Return mIsValid
        End Get
    End Property

    Public ReadOnly Property Center As Point3d
        Get
            Return mCenter
        End Get
    End Property

    ''' <summary>
    ''' Creates a new  instance of the <see cref="BoundingBox"/> class.
    ''' </summary>
    ''' <param name="topLeftCorner">The coordinates selecting the top left corner of the rectangle representing the bounding box.</param>
    ''' <param name="angle_rad">The angle of the base of the rectangle with respect to the (1,0,0) vector.</param>
    ''' <param name="base_ud">The size of the base of the rectangle.</param>
    ''' <param name="height_ud">The size of the height of the rectangle with respect to base.</param>
    Public Sub New(ByVal topLeftCorner As Point3d, angle_rad As Double, base_ud As Double, height_ud As Double)
        ' A zero or negative side makes the box invalid. setMe is then skipped, so corners and
        ' center keep the default Point3d value and must not be used unless IsValid is true.
        If base_ud <= 0.0 Or height_ud <= 0.0 Then
            mIsValid = False
        Else
            mIsValid = True
        End If
        mTopLeftCorner = topLeftCorner
        mAngle_rad = angle_rad
        mBase_ud = base_ud
        mHeight_ud = height_ud
        If mIsValid Then
            setMe()
        End If
    End Sub


    Private Sub setMe()

        Dim baseDirection As Geometry.Vector3d = Geometry.Vector3d.XAxis
        ' Rotating about the Z axis keeps the rectangle parallel to the XY plane, with the angle
        ' measured from the X axis.
        baseDirection = baseDirection.RotateBy(mAngle_rad, Geometry.Vector3d.ZAxis)

        Dim baseDirectionNormal As Geometry.Vector3d = baseDirection.GetNormal()
        Dim heightDirectionNormal As Geometry.Vector3d = baseDirectionNormal.GetPerpendicularVector()

        mTopRightCorner = mTopLeftCorner + mBase_ud * baseDirectionNormal
        ' Bottom corners are reached by subtracting the perpendicular, so the height extends away
        ' from the side that vector points to.
        mBottomLeftCorner = mTopLeftCorner - mHeight_ud * heightDirectionNormal
        mBottomRightCorner = mBottomLeftCorner + mBase_ud * baseDirectionNormal

        ' Midpoint of the diagonal. With top left (0,0,0), angle 0, base 10, height 4 and the
        ' perpendicular along +Y, bottom right is (10,-4,0) and center (5,-2,0).
        mCenter = mTopLeftCorner + 0.5 * mTopLeftCorner.GetVectorTo(mBottomRightCorner)

    End Sub


End Class
