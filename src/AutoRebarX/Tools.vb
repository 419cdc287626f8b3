Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX

    Public NotInheritable Class Tools

        ''' <summary>
        ''' The application names of the AutoRebar objects the Edit command opens. A stirrup, a
        ''' loop and a spiral also carry the bar's name, so their own names come first.
        ''' </summary>
        Private Shared ReadOnly EditableAppNames As String() = {
            Xdata.XdataStirrupX.XdataAppNameStirrup, Xdata.XdataLoopX.XdataAppNameLoop, Xdata.XdataSpiralX.XdataAppNameSpiral,
            XdataAutoRebar.XdataAppNameRebar,
            XdataAutoRebar.XdataAppNameMark,
            XdataAutoRebar.XdataAppNameCall,
            XdataAutoRebar.XdataAppNameSecBar,
            XdataAutoRebar.XdataAppNameSecBars}

        ''' <summary>
        ''' True when the object carries the xdata of an AutoRebar object; regAppName is then the
        ''' application name that tells what it is. The object is only read, in a transaction of its
        ''' own that nests in the caller's when there is one.
        ''' </summary>
        Public Shared Function IsEntityX(id As ObjectId, ByRef regAppName As String) As Boolean
            Using tr As Transaction = id.Database.TransactionManager.StartTransaction()
                Dim obj As DBObject = tr.GetObject(id, OpenMode.ForRead)
                For Each appName In EditableAppNames
                    If obj.GetXDataForApplication(appName) IsNot Nothing Then
                        regAppName = appName
                        Return True
                    End If
                Next
            End Using
            Return False
        End Function

        ''' <summary>
        ''' IsEntityX for a caller that holds no transaction: the object is opened and closed here.
        ''' </summary>
        Public Shared Function IsEntityXOpenClose(id As ObjectId, ByRef regAppName As String) As Boolean
            Return IsEntityX(id, regAppName)
        End Function

        ''' <summary>
        ''' The concrete cover of a bar drawn at offset_u from the concrete edge, the distance of its
        ''' axis: cover_u = offset_u - diameter_u / 2. False, with cover_u 0, when the offset is 0,
        ''' that is when the bar is not drawn from a concrete edge. All in one unit.
        ''' </summary>
        Public Shared Function TryGetCover_u(offset_u As Double, diameter_u As Double, ByRef cover_u As Double) As Boolean
            If offset_u = 0 Then
                cover_u = 0
                Return False
            End If
            cover_u = offset_u - diameter_u / 2
            Return True
        End Function

        ''' <summary>
        ''' The inverse of TryGetCover_u: the offset of the bar's axis from the concrete edge,
        ''' cover_u + diameter_u / 2.
        ''' </summary>
        Public Shared Function GetOffset_u(cover_u As Double, diameter_u As Double) As Double
            Return cover_u + diameter_u / 2
        End Function

        ''' <summary>
        ''' The index of a precision in the fraction combos, the inverse of
        ''' ImperialFormat.GetPrecision: first gives 0, eighth gives 3.
        ''' </summary>
        Public Shared Function GetIndex(precision As ImperialFormat.Precision) As Integer
            Select Case precision
                Case ImperialFormat.Precision.first
                    Return 0
                Case ImperialFormat.Precision.second
                    Return 1
                Case ImperialFormat.Precision.fourth
                    Return 2
                Case ImperialFormat.Precision.eighth
                    Return 3
                Case Else
                    Throw New ArgumentOutOfRangeException(NameOf(precision), precision, "Not a precision of the fraction combos.")
            End Select
        End Function

        ''' <summary>
        ''' UnitsX.GetShortName: "mm", "in"...
        ''' </summary>
        Public Shared Function GetShortName(unit As UnitsX.Length) As String
            Return UnitsX.GetShortName(unit)
        End Function

    End Class

End Namespace
