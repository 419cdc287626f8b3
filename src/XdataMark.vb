' Persists a rebar mark's data as extended data on a line under XdataAppNameMark. The data is a
' run of fixed fields (numbers, two rebar handles, a description and dimension settings), then the
' dimension's handle, then a variable list of linked handles. Write builds the ResultBuffer with
' the fixed fields at IndiceXdataMark positions, the dimension handle at index numOfFixedFields
' and the linked handles after it, then attaches it inside its own transaction. Read reverses this
' layout, so any change to an index must be made in both methods. ContainsMarkXData tests for the
' data and Clear removes it.
Imports System.Globalization
Public Class XdataMark
    Inherits XdataAutoRebar
    ' the element order is: 1) appname , 2) markNumber, 
    ' 3) first rebar handle 4) isVaraible ,5) second rebar handle
    ' 6) description 7) scale 8) n 9) a 10) b 11) spacing
    ' 12) is connected to dimension 13) extension 14) dimension handle
    ' 15) and following: linked handles

    Private Const numOfFixedFields As Integer = 13

    Private _MarkNumber As Integer
    Public Property MarkNumber As Integer
        Get
            Return _MarkNumber
        End Get
        Set(value As Integer)
            _MarkNumber = value
        End Set
    End Property
    Private _RebarHandle1 As Autodesk.AutoCAD.DatabaseServices.Handle
    Public Property RebarHandle1 As Autodesk.AutoCAD.DatabaseServices.Handle
        Get
            Return _RebarHandle1
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.Handle)
            _RebarHandle1 = value
        End Set
    End Property

    Private _IsVariable As Boolean
    Public Property IsVariable As Boolean
        Get
            Return _IsVariable
        End Get
        Set(value As Boolean)
            _IsVariable = value
        End Set
    End Property
    Private _RebarHandle2 As Autodesk.AutoCAD.DatabaseServices.Handle
    Public Property RebarHandle2 As Autodesk.AutoCAD.DatabaseServices.Handle
        Get
            Return _RebarHandle2
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.Handle)
            _RebarHandle2 = value
        End Set
    End Property

    Private _Description As String
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Private _Scale As Double
    Public Property Scale As Double
        Get
            Return _Scale
        End Get
        Set(value As Double)
            _Scale = value
        End Set
    End Property
    Private _n As Integer
    Public Property n As Integer
        Get
            Return _n
        End Get
        Set(value As Integer)
            _n = value
        End Set
    End Property
    Private _a As Integer
    Public Property a As Integer
        Get
            Return _a
        End Get
        Set(value As Integer)
            _a = value
        End Set
    End Property
    Private _b As Integer
    Public Property b As Integer
        Get
            Return _b
        End Get
        Set(value As Integer)
            _b = value
        End Set
    End Property
    Private _Spacing_ud As Double
    Public Property Spacing_ud As Double
        Get
            Return _Spacing_ud
        End Get
        Set(value As Double)
            _Spacing_ud = value
        End Set
    End Property
    Private _Extension_ud As Double
    Public Property Extension_ud As Double
        Get
            Return _Extension_ud
        End Get
        Set(value As Double)
            _Extension_ud = value
        End Set
    End Property
    Private _IsconnectedToDimension As Boolean
    Public Property IsconnectedToDimension As Boolean
        Get
            Return _IsconnectedToDimension
        End Get
        Set(value As Boolean)
            _IsconnectedToDimension = value
        End Set
    End Property
    Private _DimensionHandle As Autodesk.AutoCAD.DatabaseServices.Handle

    Public Property DimensionHandle As Autodesk.AutoCAD.DatabaseServices.Handle
        Get
            Return _DimensionHandle
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.Handle)
            _DimensionHandle = value
        End Set
    End Property

    Private _LinkedHandles As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Handle)

    Public Property LinkedHandles As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Handle)
        Get
            Return _LinkedHandles
        End Get
        Set(value As System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Handle))
            _LinkedHandles = value
        End Set
    End Property


    ''' <summary>
    ''' Starts with an empty list so Read can call Clear on it and Write can take its Count without
    ''' a null check.
    ''' </summary>
    Friend Sub New()

        MyBase.New()
        LinkedHandles = New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Handle)

    End Sub


    ''' <summary>
    ''' True for any data under the mark app name, however many entries it holds.
    ''' </summary>
    Public Shared Function ContainsMarkXData(ByVal line As Autodesk.AutoCAD.DatabaseServices.Line) As Boolean

        Dim resBuf = line.GetXDataForApplication(XdataAppNameMark)
        If resBuf Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns False only when the line has no mark data; a buffer shorter than 14 entries throws
    ''' IndexOutOfRangeException, and a non-hex handle string throws FormatException.
    ''' </summary>
    Public Function Read(ByVal line As Autodesk.AutoCAD.DatabaseServices.Line) As Boolean

        Dim resBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim tvCount As Integer

        resBuf = line.GetXDataForApplication(XdataAppNameMark)

        If resBuf Is Nothing Then
            Return False

        End If

        Dim values() As Autodesk.AutoCAD.DatabaseServices.TypedValue = resBuf.AsArray()
        tvCount = values.Count


        ' The Integer, Boolean and Double properties receive the Object values by implicit
        ' conversion under Option Strict Off; flags stored as 32-bit integers read back False for
        ' 0 and True otherwise.
        MarkNumber = (values(IndiceXdataMark.MarkNumber).Value)

        RebarHandle1 = New Autodesk.AutoCAD.DatabaseServices.Handle(Long.Parse(values(IndiceXdataMark.RebarHandle1).Value.ToString, NumberStyles.HexNumber))
        IsVariable = (values(IndiceXdataMark.IsVariable).Value)
        RebarHandle2 = New Autodesk.AutoCAD.DatabaseServices.Handle(Long.Parse(values(IndiceXdataMark.RebarHandle2).Value.ToString, NumberStyles.HexNumber))
        Description = (values(IndiceXdataMark.Description).Value).ToString
        Scale = (values(IndiceXdataMark.Scale).Value)
        n = (values(IndiceXdataMark.n).Value)
        a = (values(IndiceXdataMark.a).Value)
        b = (values(IndiceXdataMark.b).Value)
        Spacing_ud = (values(IndiceXdataMark.Spacing).Value)
        IsconnectedToDimension = (values(IndiceXdataMark.IsConnectedToDimension).Value)
        Extension_ud = (values(IndiceXdataMark.Extension).Value)
        ' The dimension handle is read at the fixed index numOfFixedFields rather than through
        ' IndiceXdataMark, which matches where Write places it.
        DimensionHandle = New Autodesk.AutoCAD.DatabaseServices.Handle(Long.Parse(values(numOfFixedFields).Value.ToString, NumberStyles.HexNumber))


        ' This leaves the number of linked handles. With 2 handles Count is 16 and 16 - 1 - 13
        ' gives 2, so the loop reads indexes 14 and 15; with none the result is 0 and the loop
        ' does not run.
        tvCount = tvCount - 1 - numOfFixedFields

        ' Cleared first so that repeated reads do not append to a previous list.
        LinkedHandles.Clear()
        For i As Integer = 1 To tvCount
            LinkedHandles.Add(Utility.GetHandle(values(numOfFixedFields + i).Value.ToString()))
        Next
        Return True

    End Function

    ''' <summary>
    ''' Takes the line's ObjectId and opens the line ForWrite in its own transaction; only the
    ''' Commit keeps the change, since disposing an uncommitted transaction aborts it. AutoCAD
    ''' rejects the data unless XdataAppNameMark is registered in the database's RegAppTable.
    ''' </summary>
    Sub Write(ByVal database As Autodesk.AutoCAD.DatabaseServices.Database, ByRef lineId As Autodesk.AutoCAD.DatabaseServices.ObjectId)

        Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction = database.TransactionManager.StartTransaction

        Using tr


            ' This local n shadows the n property for the rest of the method, which is why the
            ' mark's n, a and b are written from the backing fields _n, _a and _b.
            Dim n As Integer = LinkedHandles.Count
            Dim values(numOfFixedFields + n) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            values(IndiceXdataMark.AppName) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, XdataAppNameMark)
            values(IndiceXdataMark.MarkNumber) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, MarkNumber)
            ' Handle.ToString yields the hexadecimal text that Read parses back with
            ' NumberStyles.HexNumber.
            values(IndiceXdataMark.RebarHandle1) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataHandle, RebarHandle1.ToString)
            values(IndiceXdataMark.IsVariable) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, IsVariable)
            values(IndiceXdataMark.RebarHandle2) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataHandle, RebarHandle2.ToString)
            values(IndiceXdataMark.Description) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString, Description)
            values(IndiceXdataMark.Scale) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal, Scale)
            values(IndiceXdataMark.n) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, _n)
            values(IndiceXdataMark.a) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, _a)
            values(IndiceXdataMark.b) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, _b)
            values(IndiceXdataMark.Spacing) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal, Spacing_ud)
            values(IndiceXdataMark.IsConnectedToDimension) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, IsconnectedToDimension)
            values(IndiceXdataMark.Extension) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal, Extension_ud)
            values(numOfFixedFields) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataHandle, DimensionHandle.ToString)

            ' LinkedHandles(i - 1) goes to index numOfFixedFields + i, so the first linked handle
            ' lands at 14, right after the dimension handle at 13.
            For i As Integer = 1 To n
                values(numOfFixedFields + i) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataHandle, LinkedHandles(i - 1).ToString)
            Next


            Dim resBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(values)

            Dim line As Autodesk.AutoCAD.DatabaseServices.Line = tr.GetObject(lineId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            line.XData = resBuf

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' A buffer holding only the app name removes the mark data from the line; the line must
    ''' already be open for write because no transaction is started here.
    ''' </summary>
    Public Sub Clear(ByVal line As Autodesk.AutoCAD.DatabaseServices.Line)

        Dim values(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue

        values(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, XdataAppNameMark)

        line.XData = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(values)
    End Sub


End Class
