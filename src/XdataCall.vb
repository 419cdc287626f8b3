' Stores and restores a callout line's settings as AutoCAD extended data under the
' XdataAppNameCall application name. The properties hold five display flags, the handle of the
' linked mark and a scale. Write packs them into a ResultBuffer at positions given by
' IndiceXdataCall and attaches it to the line inside its own transaction. Read unpacks the same
' positions from a line back into the properties. ContainsCalloutData only tests whether the line
' carries data under that name, and Clear strips it.
Imports System.Globalization
Public Class XdataCall
    Inherits XdataAutoRebar

    ' the element order is: 1) appname, 2) to 6) display flags,
    ' 7) mark handle, 8) scale
    Private Const numOfFixedFields As Integer = 7

    Private _DisplayD As Boolean
    Public Property DisplayD As Boolean
        Get
            Return _DisplayD
        End Get
        Set(value As Boolean)
            _DisplayD = value
        End Set
    End Property

    Private _DisplayN As Boolean
    Public Property DisplayN As Boolean
        Get
            Return _DisplayN
        End Get
        Set(value As Boolean)
            _DisplayN = value
        End Set
    End Property


    Private _DisplayL As Boolean
    Public Property DisplayL As Boolean
        Get
            Return _DisplayL
        End Get
        Set(value As Boolean)
            _DisplayL = value
        End Set
    End Property

    Private _DisplayE As Boolean
    Public Property DisplayE As Boolean
        Get
            Return _DisplayE
        End Get
        Set(value As Boolean)
            _DisplayE = value
        End Set
    End Property

    Private _DisplayNotes As Boolean
    Public Property DisplayNotes As Boolean
        Get
            Return _DisplayNotes
        End Get
        Set(value As Boolean)
            _DisplayNotes = value
        End Set
    End Property

    Private _MarkHandle As Autodesk.AutoCAD.DatabaseServices.Handle
    Public Property MarkHandle As Autodesk.AutoCAD.DatabaseServices.Handle
        Get
            Return _MarkHandle
        End Get
        Set(value As Autodesk.AutoCAD.DatabaseServices.Handle)
            _MarkHandle = value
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

    ''' <summary>
    ''' True for any data under the call app name, whatever its length, so a True result does not
    ''' guarantee that Read will find every field.
    ''' </summary>
    Public Shared Function ContainsCalloutData(ByVal line As Autodesk.AutoCAD.DatabaseServices.Line) As Boolean

        Dim resBuf = line.GetXDataForApplication(XdataAppNameCall)
        If resBuf Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Function Read(ByVal line As Autodesk.AutoCAD.DatabaseServices.Line) As Boolean

        Dim resBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer

        resBuf = line.GetXDataForApplication(XdataAppNameCall)

        If resBuf Is Nothing Then
            Return False

        End If

        ' The Boolean and Double properties take the Object values by implicit conversion, which
        ' needs Option Strict Off; an integer flag of 0 reads back False and any other value True.
        Dim values() As Autodesk.AutoCAD.DatabaseServices.TypedValue = resBuf.AsArray()
        DisplayD = values(IndiceXdataCall.DisplayD).Value
        DisplayN = values(IndiceXdataCall.DisplayN).Value
        DisplayL = values(IndiceXdataCall.DisplayL).Value
        DisplayE = values(IndiceXdataCall.DisplayE).Value
        DisplayNotes = values(IndiceXdataCall.DisplayNotes).Value
        ' The handle is stored as text and parsed as hexadecimal into a Long, so a non-hex value
        ' throws FormatException instead of returning False.
        MarkHandle = New Autodesk.AutoCAD.DatabaseServices.Handle(Long.Parse(values(IndiceXdataCall.MarkHandle).Value.ToString, NumberStyles.HexNumber))
        Scale = (values(IndiceXdataCall.Scale).Value)

        Return True

    End Function

    ''' <summary>
    ''' Takes the line's ObjectId rather than an open Line because it opens the line ForWrite in its
    ''' own transaction; without the Commit the Using block would dispose the transaction and abort
    ''' the change. AutoCAD accepts the data only if XdataAppNameCall is already registered in the
    ''' database's RegAppTable.
    ''' </summary>
    Public Sub Write(ByVal database As Autodesk.AutoCAD.DatabaseServices.Database, _
                     ByRef lineId As Autodesk.AutoCAD.DatabaseServices.objectID)

        Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction = database.TransactionManager.StartTransaction
        Using tr

            Dim values(numOfFixedFields) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            values(IndiceXdataCall.AppName) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, XdataAppNameCall)
            values(IndiceXdataCall.DisplayD) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, DisplayD)
            values(IndiceXdataCall.DisplayN) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, DisplayN)
            values(IndiceXdataCall.DisplayL) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, DisplayL)
            values(IndiceXdataCall.DisplayE) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, DisplayE)
            values(IndiceXdataCall.DisplayNotes) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataInteger32, DisplayNotes)
            ' Handle.ToString gives the hexadecimal form that Read parses back.
            values(IndiceXdataCall.MarkHandle) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataHandle, MarkHandle.ToString)
            values(IndiceXdataCall.Scale) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataReal, Scale)

            Dim resBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(values)

            Dim line As Autodesk.AutoCAD.DatabaseServices.Line = tr.GetObject(lineId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

            line.XData = resBuf

            tr.Commit()
        End Using


    End Sub

    ''' <summary>
    ''' A buffer holding only the application name removes that application's extended data from the
    ''' line; the caller must already have the line open for write, since no transaction is started
    ''' here.
    ''' </summary>
    Public Sub Clear(ByVal line As Autodesk.AutoCAD.DatabaseServices.Line)

        Dim values(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue

        values(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, XdataAppNameCall)

        line.XData = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(values)

    End Sub
End Class
