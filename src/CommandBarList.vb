' Exports a bar list as a CSV file: marks are collected through CommandBBS, a BBS schedule is
' built from them, GetBarList turns it into a grid of strings, and the grid is written to a file
' the user names. The current culture's list separator both splits the fields and decides how
' numbers are written.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports zalranex.AutoRebarX.Commands

Public Class CommandBarList
    Inherits CommandX

    ''' <summary>
    ''' Which marks make the list: all of them (BarList) or the selected ones (selBarList).
    ''' </summary>
    Public Property Inclusion As Include

    Protected Overrides ReadOnly Property CommandName() As String
        Get
            Return "BarList"
        End Get
    End Property

    ''' <summary>
    ''' The grid is built before the save prompt; cancelling that prompt writes nothing, and only an
    ''' IOException raised while writing is caught and shown in a message box.
    ''' </summary>
    Protected Overrides Sub Implementation()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim cmdBBS As New CommandBBS With {.Inclusion = Inclusion}
        Dim bbsInputs = cmdBBS.GetBBSInputs(doc)
        ' A cancelled or empty selection ends the command before the file is asked for.
        If cmdBBS.SelectionCancelled Then Return
        ' strLineDatas holds one entry per line of the list, so its count here matches the number
        ' of data rows that GetBarList fills.
        Dim schedule = New BBS(HostApplicationServices.WorkingDatabase, bbsInputs, Geometry.Point3d.Origin, 0)

        Dim linecnt As Integer = schedule.strLineDatas.Count
        Dim mystring(,) As String = GetBarList(schedule)

        Dim myoption As New PromptSaveFileOptions("Export Bar List")
        myoption.Filter = "CSV (*.csv)|*.csv"
        myoption.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
        myoption.DeriveInitialFilenameFromDrawingName = True
        Dim result As PromptFileNameResult = doc.Editor.GetFileNameForSave(myoption)

        If result.Status = PromptStatus.OK Then

            Dim path As String = result.StringResult

            Try
                ' FileMode.CreateNew fails on an existing file, so a file the user chose to
                ' overwrite is deleted first.
                If System.IO.File.Exists(path) Then System.IO.File.Delete(path)
                Dim fs As New System.IO.FileStream(path, System.IO.FileMode.CreateNew)

                ' Leaving the Using, also on an error, closes the writer and the file with it.
                Using sw As New System.IO.StreamWriter(fs)

                    Dim listSep As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator

                    ' Row 1 is the header and rows 2 to linecnt + 1 are one per schedule line; for
                    ' example, 3 lines give rows 1 to 4. Columns 1 to 6 each end in the separator,
                    ' and column 7 ends the record with CRLF.
                    For m As Integer = 1 To linecnt + 1

                        For i As Integer = 1 To 6
                            sw.Write(mystring(m, i) & listSep)
                        Next

                        sw.Write(mystring(m, 7) & vbCrLf)

                    Next

                End Using

                fs.Close()

            Catch ex As System.IO.IOException

                MsgBox(ex.Message)

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills a grid indexed from 1: row 1 holds headers naming the units chosen in Options, and row
    ''' i holds the schedule line at index i - 2. Because VB array bounds are upper limits, row 0
    ''' and column 0 also exist but stay unused.
    ''' </summary>
    Private Shared Function GetBarList(mybbs As BBS) As String(,)
        Dim useImperial As Boolean = Options.Current.Units.UseImperialBarSizes
        Dim i As Integer, length As Integer = mybbs.strLineDatas.Count

        Dim mystring(length + 1, 7) As String

        mystring(1, 1) = "Mark"
        Select Case useImperial
            Case True
                mystring(1, 2) = ("Imperial bar size #")
            Case Else
                mystring(1, 2) = ("Diameter [" & Units.ShortName(Options.Current.Units.RebarDiameterUnit) & "]")
        End Select
        mystring(1, 3) = "Length [" & Units.ShortName(Options.Current.Units.RebarTotalLengthUnit) & "]"
        mystring(1, 4) = "QTY"
        mystring(1, 5) = "Mass [" & Units.ShortName(Options.Current.Units.UnitOfMass) & "]"
        mystring(1, 6) = ("%Mass/TOT")
        mystring(1, 7) = "Notes"

        Dim separator As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        For i = 2 To length + 1
            Dim lineData As BBS.StringLineData = mybbs.strLineDatas.Item(i - 2)

            mystring(i, 1) = lineData.MarkNumber.ToString

            mystring(i, 4) = lineData.Quantity

            mystring(i, 7) = lineData.Notes
            ' Notes holding the separator, as merged marks' notes joined with "; " may, are quoted,
            ' their quotes doubled, so they stay one field.
            If InStr(mystring(i, 7), separator) > 0 Then mystring(i, 7) = """" & mystring(i, 7).Replace("""", """""") & """"

            ' Numbers follow the separator. With a comma, the decimal point is kept, because a
            ' comma inside a number would split the field. With a semicolon, each point becomes a
            ' comma, so 12.5 is written as 12,5. The diameter symbol is stripped so the column
            ' holds only the number.
            Select Case separator
                Case ","
                    mystring(i, 2) = lineData.Diameter_cu.Replace(Options.Current.Mark.DiameterSymbol, "")
                    mystring(i, 3) = lineData.Length_cu
                    mystring(i, 5) = lineData.Mass_cu
                    mystring(i, 6) = lineData.Percent
                Case ";"
                    mystring(i, 2) = lineData.Diameter_cu.Replace(Options.Current.Mark.DiameterSymbol, "").Replace(".", ",")
                    mystring(i, 3) = lineData.Length_cu.Replace(".", ",")
                    mystring(i, 5) = lineData.Mass_cu.Replace(".", ",")
                    mystring(i, 6) = lineData.Percent.Replace(".", ",")
            End Select
        Next

        Return mystring


    End Function

End Class
