' Keeps, as extended data on a dimension under XdataAppNameDimension, the handles of the objects
' that dimension is linked to. Write puts the app name at index 0, followed by one handle entry
' per LinkedHandles item. Read walks the entries after index 0 and rebuilds the list in the same
' order.
Imports System
Public Class XdataDimension
    Inherits XdataAutoRebar
    ' the element order is: 1) appname, 2) and following: handles of the
    ' objects linked to the dimension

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
    ''' Starts with an empty list so Read and Write can use LinkedHandles without a null check.
    ''' </summary>
    Friend Sub New()

        MyBase.New()
        LinkedHandles = New System.Collections.Generic.List(Of Autodesk.AutoCAD.DatabaseServices.Handle)

    End Sub


    Public Shared Function ContainsDimensionXData(ByVal dimen As Autodesk.AutoCAD.DatabaseServices.Dimension) As Boolean

        Dim resBuf = dimen.GetXDataForApplication(XdataAppNameDimension)
        If resBuf Is Nothing Then
            Return False
        End If
        Return True
    End Function

    Public Function Read(ByVal dimen As Autodesk.AutoCAD.DatabaseServices.Dimension) As Boolean

        Dim resBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer
        Dim tvCount As Integer

        resBuf = dimen.GetXDataForApplication(XdataAppNameDimension)

        If resBuf Is Nothing Then
            Return False
        End If

        Dim values() As Autodesk.AutoCAD.DatabaseServices.TypedValue = resBuf.AsArray()
        ' The first entry is the app name, so the loop reads indexes 1 to Count-1; a buffer of the
        ' name plus 3 handles has Count 4 and yields 3 handles. The list is cleared first, so it
        ' reflects only this read.
        tvCount = values.Count - 1
        LinkedHandles.Clear()
        For i As Integer = 1 To tvCount
            LinkedHandles.Add(Utility.GetHandle((values(i).Value).ToString()))
        Next
        Return True
    End Function

    Public Sub Write(ByVal database As Autodesk.AutoCAD.DatabaseServices.Database, _
           ByRef dimenId As Autodesk.AutoCAD.DatabaseServices.ObjectId)

        Dim tr As Autodesk.AutoCAD.DatabaseServices.Transaction = database.TransactionManager.StartTransaction
        Using tr
            Dim n As Integer = LinkedHandles.Count
            ' The array has n+1 slots: index 0 for the app name and indexes 1 to n for handles, so
            ' LinkedHandles(i - 1) is shifted by one. With an empty list the buffer holds only the
            ' name, the same shape Clear writes.
            Dim values(n) As Autodesk.AutoCAD.DatabaseServices.TypedValue
            values(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, XdataAppNameDimension)
            For i As Integer = 1 To n
                values(i) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataHandle, LinkedHandles(i - 1).ToString)
            Next


            Dim resBuf As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(values)

            Dim dimen As Autodesk.AutoCAD.DatabaseServices.Dimension = tr.GetObject(dimenId, _
                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
            dimen.XData = resBuf

            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Expects the dimension to be open for write already; no transaction is started here.
    ''' </summary>
    Public Sub Clear(ByVal dimen As Autodesk.AutoCAD.DatabaseServices.Dimension)
        Dim values(0) As Autodesk.AutoCAD.DatabaseServices.TypedValue
        values(0) = New Autodesk.AutoCAD.DatabaseServices.TypedValue(Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataRegAppName, XdataAppNameDimension)

        dimen.XData = New Autodesk.AutoCAD.DatabaseServices.ResultBuffer(values)

    End Sub

End Class
