Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
''' <summary>
'''     object to represent a BBS cell containing a mark symbol
''' </summary>
Public Class MarkCell

    Inherits Cell

#Region "Properties"

    Private mIsValid As Boolean

    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return mIsValid
        End Get
    End Property
#End Region

#Region "Constructors"
    'Initializing the MarkCell with a database, a BoundingBox and a MarkNumber
    Friend Sub New(ByVal db As Database, ByVal box As BoundingBox, ByVal MarkNumber As Integer)

        MyBase.New(box)

        ' With an invalid box, the cell stays invalid and holds no objects.
        If Not box.IsValid Then
            mIsValid = False
            Return
        End If
        Dim myMarkCellHeigth As Double
        myMarkCellHeigth = Options.Current.BendingSchedule.TableTextHeigh_ud(Options.Current.ScaleForBendingSchedule)

        ' The symbol is centred in the box and follows its angle, at the same text height used to
        ' size the mark column.
        Dim markSymbol As MarkSymbol = New MarkSymbol(db, MarkNumber.ToString(), myMarkCellHeigth, box.Center, box.Angle_rad)
        ' If the symbol is invalid, the cell stays invalid and empty.
        If markSymbol.IsValid Then
            mIsValid = True
            For Each dbobject As DBObject In markSymbol.DBObjects
                Me.DBObjects.Add(dbobject)
            Next
        End If

    End Sub

#End Region

End Class
