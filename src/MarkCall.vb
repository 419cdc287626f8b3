Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
''' <summary>
''' Builds a call-out to a mark between two points, in one of two forms. It can be a set of entities
''' made by MarkObjects, or, when overruling, one Line that carries xdata. Until Dispose runs, the
''' instance holds the entities it collected in DBObjects.
''' </summary>
Public Class MarkCall
    Implements IDisposable
    Private mDatabase As Database
    Private mDBObjects As DBObjectCollection
    Private mMarkSymbol As MarkSymbol
    Private mTextes As List(Of DBText)
    Private mLine As Line
    Private mMarkHandle As Handle
    Private mMarkStrings As MarkStrings
    Private mScale As Double
    Private mStartPoint As Point3d
    Private mEndPoint As Point3d
    Public ReadOnly Property Database As Database
        Get
            Return mDatabase
        End Get
    End Property
    ''' <summary>
    ''' Created lazily so SetMe and Dispose can use it without any earlier setup.
    ''' </summary>
    Public ReadOnly Property DBObjects As DBObjectCollection
        Get
            If (mDBObjects Is Nothing) Then
                mDBObjects = New DBObjectCollection()
            End If
            Return mDBObjects
        End Get
    End Property
    Public ReadOnly Property MarkSymbol() As MarkSymbol
        Get
            Return mMarkSymbol
        End Get
    End Property
    Public ReadOnly Property Textes() As List(Of DBText)
        Get
            If mTextes Is Nothing Then mTextes = New List(Of DBText)
            Return mTextes
        End Get
    End Property
    Public ReadOnly Property Line() As Line
        Get
            Return mLine
        End Get
    End Property
    Public ReadOnly Property MarkHandle() As Handle
        Get
            Return mMarkHandle
        End Get
    End Property
    Public ReadOnly Property MarkStrings() As MarkStrings
        Get
            Return mMarkStrings
        End Get
    End Property
    Public ReadOnly Property Scale() As Double
        Get
            Return mScale
        End Get
    End Property
    Friend Sub New(ByVal db As Database, ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal markNumber As Integer, ByVal markStr As MarkStrings, ByVal scale As Double)
        ' Makes a new mark call with no handle
        mStartPoint = startPoint
        ' Display options come from Options.Current.MarkCall through the six-argument SetMe.
        ' MarkHandle keeps its default Handle value, and an overruling DrawMe writes that value
        ' into the xdata.
        mEndPoint = endPoint
        SetMe(db, startPoint, endPoint, markNumber, markStr, scale)
    End Sub
    ''' <summary>
    ''' Takes display options explicitly, as GetCall does when it rebuilds a call from xdata. The
    ''' overload below reads them from the current options instead.
    ''' </summary>
    Friend Sub New(ByVal db As Database, ByVal startPoint As Point3d, ByVal endpoint As Point3d, ByVal markHandle As Handle, ByVal scale As Double, ByVal dispOpt As MarkDisplayOptions)
        ' Makes a new mark call from a mark handle
        ' If mark handle was not found prints the mark handle in mark
        mMarkHandle = markHandle
        mStartPoint = startPoint
        mEndPoint = endpoint
        ' When no mark is found, mark number 0 is passed along with the error text, so the drawn
        ' call carries that message.
        Dim mark As Mark = Mark.TryToGetMarkFromHandle(db, markHandle)
        If mark Is Nothing Then
            Dim ms As MarkStrings
            ms.ErrorMessage = " **ERROR: Mark " & markHandle.ToString & " NOT FOUND**"
            SetMe(db, startPoint, endpoint, 0, ms, scale, dispOpt)
        Else
            SetMe(db, startPoint, endpoint, mark.MarkNumber, mark.MarkStrings, scale, dispOpt)
        End If
    End Sub
    Friend Sub New(ByVal db As Database, ByVal startPoint As Point3d, ByVal endpoint As Point3d, ByVal markHandle As Handle, ByVal scale As Double)
        ' Makes a new mark call from a mark handle
        ' If mark handle was not found prints the mark handle in mark
        mMarkHandle = markHandle
        mStartPoint = startPoint
        mEndPoint = endpoint
        Dim mark As Mark = Mark.TryToGetMarkFromHandle(db, markHandle)
        If mark Is Nothing Then
            Dim ms As MarkStrings
            ms.ErrorMessage = " **ERROR: Mark " & markHandle.ToString & " NOT FOUND**"
            SetMe(db, startPoint, endpoint, 0, ms, scale)
        Else
            SetMe(db, startPoint, endpoint, mark.MarkNumber, mark.MarkStrings, scale)
        End If
    End Sub
    Private Sub SetMe(ByVal db As Database, ByVal startPoint As Point3d, ByVal endPoint As Point3d, markNumber As Integer, markStr As MarkStrings, scale As Double, ByVal dispOpt As MarkDisplayOptions)
        ' MarkObjects builds the entities. The strings are filtered by dispOpt, and the text
        ' height is scaled from the mark options. The entities are copied into DBObjects before
        ' the database, strings and scale are recorded.
        Dim mo As New MarkObjects(db, markNumber.ToString, markStr.GetStrings(dispOpt), Options.Current.Mark.TextHeight_ud(scale), Styles.TextStyle.Id(db), startPoint, endPoint)
        For Each dbo As DBObject In mo.DBObjects
            Me.DBObjects.Add(dbo)
        Next
        mDatabase = db
        mMarkStrings = markStr
        mScale = scale
    End Sub
    Private Sub SetMe(ByVal db As Database, ByVal startPoint As Point3d, ByVal endPoint As Point3d, markNumber As Integer, markStr As MarkStrings, scale As Double)
        Dim dispOpt As New MarkDisplayOptions
        dispOpt.DisplayDiameter = Options.Current.MarkCall.DisplayD
        dispOpt.DisplayN = Options.Current.MarkCall.DisplayN
        dispOpt.DisplayL = Options.Current.MarkCall.DisplayL
        dispOpt.DisplayE = Options.Current.MarkCall.DisplayE
        SetMe(db, startPoint, endPoint, markNumber, markStr, scale, dispOpt)
    End Sub
    ''' <summary>
    ''' In overrule mode, only a plain Line goes on the lines layer, with xdata holding the display
    ''' flags, handle and scale. This lets GetCall rebuild the call later. Otherwise, the prebuilt
    ''' entities go on the marks layer in the named block table record.
    ''' </summary>
    Public Sub DrawMe(ByVal BTRName As String, ByVal isOverruling As Boolean)
        If isOverruling Then
            ' The xdata application names are registered before any xdata is written, because
            ' AutoCAD rejects xdata for an unregistered application.
            XdataAutoRebar.RegisterAutoRebarXdataAppNames(Database)
            Dim xcall As New XdataCall
            xcall.DisplayD = Options.Current.MarkCall.DisplayD
            xcall.DisplayN = Options.Current.MarkCall.DisplayN
            xcall.DisplayL = Options.Current.MarkCall.DisplayL
            xcall.DisplayE = Options.Current.MarkCall.DisplayE
            xcall.DisplayNotes = Options.Current.MarkCall.DisplayNotes
            xcall.MarkHandle = Me.MarkHandle
            xcall.Scale = Me.Scale
            mLine = New Line(mStartPoint, mEndPoint)
            mLine.LayerId = zalranex.AutoRebarX.Layers.GetId(Database, zalranex.AutoRebarX.Layers.Key.Lines)
            Utility.AddToBTR(Database, mLine, BTRName)
            ' The line must already be in the database, through AddToBTR, before its ObjectId and
            ' Handle can be used for the xdata and the mark link.
            xcall.Write(Database, mLine.Id)
            Mark.TryAddLinkedHandleToMark(Database, Me.MarkHandle, mLine.Handle)
        Else
            ' Each collected object is cast to Entity to set its layer, so MarkObjects must supply
            ' entities only or the cast fails.
            For Each dbo As Entity In Me.DBObjects
                dbo.LayerId = zalranex.AutoRebarX.Layers.GetId(Database, zalranex.AutoRebarX.Layers.Key.Marks)
            Next
            Utility.AddToBTR(Database, Me.DBObjects, BTRName)
        End If
    End Sub
    Public Sub DrawMe(ByVal isOverruling As Boolean)
        DrawMe(Utility.CurrentSpaceName(Database), isOverruling)
    End Sub

    ''' <summary>
    ''' Reverses an overruling DrawMe. It reads the xdata from the line and returns Nothing when the
    ''' line carries none. Otherwise it rebuilds the call from the line's endpoints and the stored
    ''' handle, scale and display flags.
    ''' </summary>
    Public Shared Function GetCall(ByVal db As Database, lineWithXdata As Line) As MarkCall
        Dim xcall As New XdataCall
        If xcall.Read(lineWithXdata) Then
            Return New MarkCall(db, lineWithXdata.StartPoint, lineWithXdata.EndPoint, xcall.MarkHandle, xcall.Scale, New MarkDisplayOptions(xcall))
        Else
            Return Nothing
        End If
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' disposedValue makes repeat calls do nothing, so each collected object is disposed at
        ' most once.
        If Not Me.disposedValue Then
            If disposing Then
                For Each dbo As DBObject In DBObjects
                    dbo.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
