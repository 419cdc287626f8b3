' Holds the parameters for counting grouped items and computes their total in GetTotalNumber. The
' base count is n times (a + b). When both the spacing and the range are positive, that count is
' multiplied by the number of spacing intervals plus one. The range is either fixed by the
' constructor or, for an instance built from a dimension handle and database, re-read from that
' dimension's measurement on every read of the total. That read overwrites Range_ud and updates
' ConnectionLost, so the flag reflects only the latest read.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class GroupingData
    Public n As Integer = 1
    Public a As Integer = 1
    Public b As Integer = 0
    Public Spacing_ud As Double = 0
    Public Range_ud As Double = 0

    Private mDatabase As Database
    Private mIsConnectedToDimension As Boolean = False
    Private mDimensionHandle As Handle
    Private mConnectionLost As Boolean

    Public ReadOnly Property database As Database
        Get
            Return mDatabase
        End Get
    End Property

    Public ReadOnly Property IsConnectedToDimension As Boolean
        Get
            Return mIsConnectedToDimension
        End Get
    End Property

    Public ReadOnly Property DimensionHandle As Handle
        Get
            Return mDimensionHandle
        End Get
    End Property

    Public ReadOnly Property ConnectionLost As Boolean
        Get
            Return mConnectionLost
        End Get
    End Property

    Public ReadOnly Property GetTotalNumber As Integer
        Get
            If Spacing_ud <= 0 Then
                GetTotalNumber = n * (a + b)
            Else
                Dim value

                If IsConnectedToDimension Then
                    Dim dimension As Dimension = Utility.TryGetDimension(database, DimensionHandle)

                    If dimension Is Nothing Then
                        ' A dimension that can no longer be found yields a total of 0 instead of
                        ' falling back to the last stored range.
                        mConnectionLost = True
                        Return 0
                    Else
                        Range_ud = dimension.Measurement
                        dimension.Dispose()
                        mConnectionLost = False
                    End If
                End If

                If Range_ud <= 0 Then
                    GetTotalNumber = n * (a + b)
                Else
                    ' Convert.ToInt32 rounds to the nearest integer, with ties going to even. For
                    ' example, a range of 1000 with spacing 300 gives 3.33, which rounds to 3, so
                    ' with n 2, a 1 and b 0 the total is 2 * 1 * 4 = 8.
                    value = System.Convert.ToInt32(Range_ud / Spacing_ud)
                    GetTotalNumber = n * (a + b) * (value + 1)
                End If
            End If
        End Get
    End Property

    Friend Sub New()

    End Sub

    Friend Sub New(n As Integer, a As Integer, b As Integer, spacing_ud As Double, extension_ud As Double)
        Me.n = n
        Me.a = a
        Me.b = b
        Me.Spacing_ud = spacing_ud
        Me.Range_ud = extension_ud
        mIsConnectedToDimension = False
    End Sub

    Friend Sub New(n As Integer, a As Integer, b As Integer, spacing_ud As Double, dimensionHandle As Handle, db As Database)
        Me.n = n
        Me.a = a
        Me.b = b
        Me.Spacing_ud = spacing_ud
        mDimensionHandle = dimensionHandle
        mIsConnectedToDimension = True
        mDatabase = db
    End Sub
End Class
