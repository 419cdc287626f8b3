' Builds a bar bending schedule table as a list of drawable cells from rebar inputs. The
' constructor passes the inputs to SetMe, which turns them into numeric rows sorted by mark number
' (GetLineDatas) and then into display strings (GetStringLineDatas). SetMe measures every header
' and data entry with temporary cells to size each column and row. It then places the title cells,
' one row of cells per mark, and a total-mass row along axes rotated by the given angle from the
' given position. Measurement reads X and Y sizes from combined extents, so measured objects are
' built at angle zero at the origin. Nothing is drawn until DrawMe hands each stored cell to its
' own DrawMe.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices

''' <summary>
'''     BBS object
''' </summary>
Public Class BBS

#Region "Module level variables"
    ''' <summary>
    ''' Database passed to every measuring object and every text or mark cell; also exposed through
    ''' the Database property.
    ''' </summary>
    Private mDatabase As Database
    ''' <summary>
    ''' Every table cell in creation order: eight title cells, then for each row a mark, diameter,
    ''' one or two shape, length, quantity, mass, percentage and notes cell, then one total cell.
    ''' </summary>
    Private mCells As List(Of Cell)
    ''' <summary>
    ''' Sum of the row masses in kilograms, set near the end of SetMe and converted to the display
    ''' unit only for the total text.
    ''' </summary>
    Private mTotalMass_kg As Double
    ''' <summary>
    ''' Formatted rows in ascending mark order, built once in SetMe and used both for measuring
    ''' columns and for creating row cells.
    ''' </summary>
    Private mStringLineDatas As List(Of StringLineData)
#End Region


#Region "Properties"
    Public ReadOnly Property Database() As Database
        Get
            Return mDatabase
        End Get
    End Property


    ''' <summary>
    ''' Table text height at the schedule scale; mark symbols are measured at this height so their
    ''' size matches what MarkCell draws with the same option.
    ''' </summary>
    Private ReadOnly Property TextHeigth_ud As Double
        Get
            Return Options.Current.BendingSchedule.TableTextHeigh_ud(Options.Current.ScaleForBendingSchedule)
        End Get
    End Property

    Public ReadOnly Property Cells() As List(Of Cell)
        Get
            Return mCells

        End Get
    End Property

    ''' <summary>
    ''' Only meaningful after the constructor has run SetMe, which sets the backing field.
    ''' </summary>
    Public ReadOnly Property TotalMass_kg As Double
        Get
            Return mTotalMass_kg
        End Get
    End Property

    ''' <summary>
    ''' Returns the same list instance SetMe built, so changes made through it alter the stored
    ''' rows.
    ''' </summary>
    Public ReadOnly Property strLineDatas As List(Of StringLineData)
        Get
            Return mStringLineDatas
        End Get
    End Property
#End Region

#Region "Constructors"
    'Initializing the BBS with a dataBase and a list of BBSInput
    Friend Sub New(ByVal db As Database, ByVal BBSInputs As List(Of BBSInput), ByVal position As Point3d, ByVal angle_rad As Double)
        ' Both fields are set before SetMe because SetMe reads Database and appends to mCells.
        mDatabase = db
        mCells = New List(Of Cell)
        SetMe(db, BBSInputs, position, angle_rad)

    End Sub


#End Region

#Region "Methods"

    ''' <summary>
    ''' Steps run in a fixed order: rows must exist before columns can be measured, and every width
    ''' and height must be known before any cell is placed, since each cell starts where the
    ''' previous one in its row ended.
    ''' </summary>
    Private Sub SetMe(ByVal db As Database, ByVal BBSInputs As List(Of BBSInput), ByVal position As Point3d, ByVal angle_rad As Double)

        'get the linedatas
        Dim lineDatas As List(Of LineData) = GetLineDatas(BBSInputs)

        'Filling the string columns
        mStringLineDatas = GetStringLineDatas(lineDatas)


        'Extracting the maximum BH values for the different columns

        Dim BHmark As BH = GetMaxBHforTitle(Titles.Mark)
        ' Each header is measured as the multi-line text that TextCell makes from the matching
        ' Titles list.
        Dim BHdiameter As BH = GetMaxBHforTitle(Titles.Diameter)
        Dim BHshape As BH = GetMaxBHforTitle(Titles.Shape)
        Dim BHlength As BH = GetMaxBHforTitle(Titles.Length)
        Dim BHquantity As BH = GetMaxBHforTitle(Titles.Quantity)
        Dim BHmass As BH = GetMaxBHforTitle(Titles.Mass)
        Dim BHper As BH = GetMaxBHforTitle(Titles.Percentage)
        Dim BHnotes As BH = GetMaxBHforTitle(Titles.Notes)


        ' The mark column is measured from mark symbols rather than plain text because MarkCell
        ' draws a MarkSymbol; the shape column gets no data measurement since its size comes from
        ' the miniature cell options.
        Dim BHmarkLine As BH = GetmaxBHforMarkColumn(lineDatas)
        Dim BHdiameterLine As BH = GetMaxBHforColumn(Column.diameter, mStringLineDatas)
        Dim BHlengthLine As BH = GetMaxBHforColumn(Column.length, mStringLineDatas)
        Dim BHquantityLine As BH = GetMaxBHforColumn(Column.quantity, mStringLineDatas)
        Dim BHmassLine As BH = GetMaxBHforColumn(Column.mass, mStringLineDatas)
        Dim BHperLine As BH = GetMaxBHforColumn(Column.percentage, mStringLineDatas)
        Dim BHnotesLine As BH = GetMaxBHforColumn(Column.notes, mStringLineDatas)



        'computing the gap
        Dim gap As Double = Options.Current.BendingSchedule.Gap_ud(Options.Current.ScaleForBendingSchedule)

        'computing the maximum title heigth
        Dim titleHeigth_ud As Double = Math.Max(BHmark.Height_ud, BHdiameter.Height_ud)
        titleHeigth_ud = Math.Max(titleHeigth_ud, BHshape.Height_ud)
        titleHeigth_ud = Math.Max(titleHeigth_ud, BHlength.Height_ud)
        titleHeigth_ud = Math.Max(titleHeigth_ud, BHquantity.Height_ud)
        titleHeigth_ud = Math.Max(titleHeigth_ud, BHmass.Height_ud)
        titleHeigth_ud = Math.Max(titleHeigth_ud, BHper.Height_ud)
        titleHeigth_ud = Math.Max(titleHeigth_ud, BHnotes.Height_ud)

        'giving the title a minimum heigth
        Dim n(7) As Integer
        ' One slot per header holding its number of text lines; the array declared with upper
        ' bound 7 has eight slots.
        n(0) = Titles.Mark.Count
        n(1) = Titles.Diameter.Count
        n(2) = Titles.Shape.Count
        n(3) = Titles.Length.Count
        n(4) = Titles.Quantity.Count
        n(5) = Titles.Mass.Count
        n(6) = Titles.Percentage.Count
        n(7) = Titles.Notes.Count
        Dim maxCount As Integer
        ' n.Count is 8, so i runs from 1 to 8 and reads n(0) to n(7); maxCount starts at 0.
        For i = 1 To n.Count
            maxCount = Math.Max(maxCount, n(i - 1))
        Next
        Dim minTitleHeigth_ud As Double
        ' Instance used to read the text height and the miniature cell width and height at the
        ' schedule scale.
        Dim bendingSchedule As New Options.Current.BendingSchedule
        minTitleHeigth_ud = bendingSchedule.TableTextHeigh_ud(Options.Current.ScaleForBendingSchedule)
        ' Title height is maxCount lines of text with one gap between lines. Example: Percentage
        ' always has two lines, so maxCount is at least 2; with text height 2.5 and gap 1 this
        ' gives 2 × 2.5 + 1 × 1 = 6, and the next step adds a gap above and below for 8.
        titleHeigth_ud = maxCount * minTitleHeigth_ud + (maxCount - 1) * gap


        titleHeigth_ud = titleHeigth_ud + 2 * gap

        'Computing the maximum line heigth
        Dim MaxLineHeigth_ud As Double
        ' The row height is the tallest data entry or the miniature cell height, whichever is
        ' greater, so shape thumbnails fit; one height is shared by every data row.
        MaxLineHeigth_ud = Math.Max(BHmarkLine.Height_ud, BHdiameterLine.Height_ud)
        MaxLineHeigth_ud = Math.Max(MaxLineHeigth_ud, bendingSchedule.MiniatureCellHeigth_ud(Options.Current.ScaleForBendingSchedule))
        MaxLineHeigth_ud = Math.Max(MaxLineHeigth_ud, BHlengthLine.Height_ud)
        MaxLineHeigth_ud = Math.Max(MaxLineHeigth_ud, BHquantityLine.Height_ud)
        MaxLineHeigth_ud = Math.Max(MaxLineHeigth_ud, BHmassLine.Height_ud)
        MaxLineHeigth_ud = Math.Max(MaxLineHeigth_ud, BHperLine.Height_ud)
        MaxLineHeigth_ud = Math.Max(MaxLineHeigth_ud, BHnotesLine.Height_ud)

        ' Adds one gap above and one below the tallest content.
        MaxLineHeigth_ud = MaxLineHeigth_ud + 2 * gap

        ' Each column width is the wider of its header and its widest data entry plus a gap on
        ' each side, so title and data cells of a column share one width. Example: header 12,
        ' widest entry 9, gap 1 gives 12 + 2 = 14.
        Dim markLineBase As Double = Math.Max(BHmarkLine.Base_ud, BHmark.Base_ud)
        markLineBase = markLineBase + 2 * gap

        Dim diameterLineBase As Double = Math.Max(BHdiameterLine.Base_ud, BHdiameter.Base_ud)
        diameterLineBase = diameterLineBase + 2 * gap

        ' The shape column width uses the miniature cell width option in place of measured data.
        Dim shapeLineBase As Double = Math.Max(bendingSchedule.MiniatureCellWidth_ud(Options.Current.ScaleForBendingSchedule), BHshape.Base_ud)
        shapeLineBase = shapeLineBase + 2 * gap

        Dim lengthLineBase As Double = Math.Max(BHlengthLine.Base_ud, BHlength.Base_ud)
        lengthLineBase = lengthLineBase + 2 * gap

        Dim quantityLineBase As Double = Math.Max(BHquantityLine.Base_ud, BHquantity.Base_ud)
        quantityLineBase = quantityLineBase + 2 * gap

        Dim massLineBase As Double = Math.Max(BHmassLine.Base_ud, BHmass.Base_ud)
        massLineBase = massLineBase + 2 * gap

        Dim perLineBase As Double = Math.Max(BHperLine.Base_ud, BHper.Base_ud)
        perLineBase = perLineBase + 2 * gap

        Dim notesLineBase As Double = Math.Max(BHnotesLine.Base_ud, BHnotes.Base_ud)
        notesLineBase = notesLineBase + 2 * gap


        'Init current position
        ' currentPos moves across the header while position stays fixed as the origin for the data
        ' rows.
        Dim currentPos As New Point3d(position.ToArray())

        'Getting the 2 vectors for the current angle
        Dim rotVector As Vector3d = Vector3d.XAxis.RotateBy(angle_rad, Vector3d.ZAxis)
        ' vect_h is the X axis rotated by angle_rad about Z; stepping by a column width along it
        ' moves to the next column.
        Dim vect_h As Vector3d = rotVector.GetNormal
        ' vect_v is the direction in which rows advance; every row's start point is offset from
        ' position along it.
        Dim vect_v As Vector3d = -vect_h.GetPerpendicularVector.GetNormal

        'Creating the title cells

        Dim MarkTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, markLineBase, titleHeigth_ud), Titles.Mark)
        mCells.Add(MarkTitleCell)
        ' currentPos advances by exactly the width just used, so the next title cell starts at
        ' this one's right edge.
        currentPos = currentPos + markLineBase * vect_h

        Dim DiameterTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, diameterLineBase, titleHeigth_ud), Titles.Diameter)
        mCells.Add(DiameterTitleCell)
        currentPos = currentPos + diameterLineBase * vect_h

        Dim ShapeTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, shapeLineBase, titleHeigth_ud), Titles.Shape)
        mCells.Add(ShapeTitleCell)
        currentPos = currentPos + shapeLineBase * vect_h

        Dim lengthTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, lengthLineBase, titleHeigth_ud), Titles.Length)
        mCells.Add(lengthTitleCell)
        currentPos = currentPos + lengthLineBase * vect_h

        Dim quantityTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, quantityLineBase, titleHeigth_ud), Titles.Quantity)
        mCells.Add(quantityTitleCell)
        currentPos = currentPos + quantityLineBase * vect_h

        Dim massTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, massLineBase, titleHeigth_ud), Titles.Mass)
        mCells.Add(massTitleCell)
        currentPos = currentPos + massLineBase * vect_h

        Dim perTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, perLineBase, titleHeigth_ud), Titles.Percentage)
        mCells.Add(perTitleCell)
        currentPos = currentPos + perLineBase * vect_h

        Dim notesTitleCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, notesLineBase, titleHeigth_ud), Titles.Notes)
        mCells.Add(notesTitleCell)
        currentPos = currentPos + notesLineBase * vect_h

        'Creating the line Cells
        Dim strs As List(Of String) = New List(Of String)

        ' Data rows begin directly below the header, offset from the fixed origin by the title
        ' height.
        Dim lineTopLeft As Point3d = position + titleHeigth_ud * vect_v
        currentPos = lineTopLeft

        ' Rows come out in ascending mark number because strLineDatas was built from the sorted
        ' inputs.
        For Each stringLineData As StringLineData In Me.strLineDatas

            'Mark Cell
            Dim markCell As MarkCell = New MarkCell(Me.Database, New BoundingBox(currentPos, angle_rad, markLineBase, MaxLineHeigth_ud), stringLineData.MarkNumber)
            mCells.Add(markCell)
            currentPos = currentPos + markLineBase * vect_h



            'Diameter Cell
            strs.Clear()
            ' strs is emptied and refilled before each text cell so each one receives a single
            ' line.
            strs.Add(stringLineData.Diameter_cu)
            Dim diameterCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, diameterLineBase, MaxLineHeigth_ud), strs)
            mCells.Add(diameterCell)
            currentPos = currentPos + diameterLineBase * vect_h

            'Shape Cell
            Dim shapecell As MiniatureCell
            ' A variable mark splits the shape column into two half-width miniatures, Rebar1 then
            ' Rebar2; the halves add up to shapeLineBase, so later columns stay aligned with the
            ' header.
            If stringLineData.IsVariable Then
                shapecell = New MiniatureCell(New BoundingBox(currentPos, angle_rad, shapeLineBase / 2, MaxLineHeigth_ud), stringLineData.Rebar1)
                mCells.Add(shapecell)
                currentPos = currentPos + shapeLineBase / 2 * vect_h
                shapecell = New MiniatureCell(New BoundingBox(currentPos, angle_rad, shapeLineBase / 2, MaxLineHeigth_ud), stringLineData.Rebar2)
                currentPos = currentPos + shapeLineBase / 2 * vect_h
                mCells.Add(shapecell)
            Else
                shapecell = New MiniatureCell(New BoundingBox(currentPos, angle_rad, shapeLineBase, MaxLineHeigth_ud), stringLineData.Rebar1)
                mCells.Add(shapecell)
                currentPos = currentPos + shapeLineBase * vect_h
            End If


            'Length Cell
            strs.Clear()
            strs.Add(stringLineData.Length_cu)
            Dim lengthCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, lengthLineBase, MaxLineHeigth_ud), strs)
            mCells.Add(lengthCell)
            currentPos = currentPos + lengthLineBase * vect_h


            'Quantity Cell
            strs.Clear()
            strs.Add(stringLineData.Quantity)
            Dim quantityCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, quantityLineBase, MaxLineHeigth_ud), strs)
            mCells.Add(quantityCell)
            currentPos = currentPos + quantityLineBase * vect_h

            'Mass Cell
            strs.Clear()
            strs.Add(stringLineData.Mass_cu)
            Dim MassCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, massLineBase, MaxLineHeigth_ud), strs)
            mCells.Add(MassCell)
            currentPos = currentPos + massLineBase * vect_h

            'Percentage Cell
            strs.Clear()
            strs.Add(stringLineData.Percent)
            Dim PerCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, perLineBase, MaxLineHeigth_ud), strs)
            mCells.Add(PerCell)
            currentPos = currentPos + perLineBase * vect_h

            'Notes Cell
            strs.Clear()
            strs.Add(stringLineData.Notes)
            Dim NotesCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, notesLineBase, MaxLineHeigth_ud), strs)
            mCells.Add(NotesCell)
            currentPos = currentPos + notesLineBase * vect_h

            ' After a full row the start point moves one row height along vect_v and back to the
            ' left edge.
            lineTopLeft = lineTopLeft + MaxLineHeigth_ud * vect_v
            currentPos = lineTopLeft
        Next


        'Total mass
        mTotalMass_kg = getTotalMass_kg(lineDatas)
        Dim totalStringMass As String
        ' The total is converted to the display mass unit and rounded to whole units, so 1234.6
        ' becomes "1235".
        totalStringMass = Math.Round(Units.Convert(mTotalMass_kg, UnitsOfMass.Kilograms, Options.Current.Units.UnitOfMass), 0).ToString()
        ' Sum of all eight column widths, so the total row spans the whole table.
        Dim lastCellsL As Double = markLineBase + diameterLineBase + shapeLineBase + lengthLineBase + quantityLineBase + massLineBase + perLineBase + notesLineBase
        Dim txt As String = "Total mass = " + totalStringMass + " " + Units.ShortName(Options.Current.Units.UnitOfMass)
        strs.Clear()
        strs.Add(txt)
        ' The total row holds one line of text plus a gap above and below.
        Dim totalLineHeigth As Double = minTitleHeigth_ud + 2 * gap
        ' After the loop currentPos is the left edge of the row below the last data row, or
        ' directly under the header when there are no rows.
        Dim lastCell As TextCell = New TextCell(Database, New BoundingBox(currentPos, angle_rad, lastCellsL, totalLineHeigth), strs)
        mCells.Add(lastCell)

    End Sub


    ''' <summary>
    ''' Keys inputs by mark number so they are read back in ascending order; SortedList.Add throws
    ''' ArgumentException on a repeated key, so two inputs with the same mark number stop the build.
    ''' </summary>
    Private Function GetSortedBBSInputs(ByVal BBSInputs As List(Of BBSInput)) As SortedList(Of Integer, BBSInput)

        Dim sortedList As SortedList(Of Integer, BBSInput) = New SortedList(Of Integer, BBSInput)

        For Each bbsinput As BBSInput In BBSInputs
            sortedList.Add(bbsinput.Mark.MarkNumber, bbsinput)
        Next

        Return sortedList

    End Function

    ''' <summary>
    ''' Builds one mark symbol per row at the origin and angle zero and measures them all together,
    ''' giving a size that fits the largest symbol.
    ''' </summary>
    Private Function GetmaxBHforMarkColumn(ByVal lineDatas As List(Of LineData)) As BH

        Dim dbobjects As DBObjectCollection = New DBObjectCollection()
        Dim markHeigth As Double = Me.TextHeigth_ud
        Dim center As Point3d = New Point3d(0, 0, 0)
        Dim angle_rad As Double = 0

        For Each linedata As LineData In lineDatas
            ' Symbols are created only to be measured; their objects are gathered into one
            ' collection before measuring.
            Dim markSymbol As MarkSymbol = New MarkSymbol(Me.Database, linedata.MarkNumber.ToString(), markHeigth, center, angle_rad)
            For Each markdbobject As DBObject In markSymbol.DBObjects
                dbobjects.Add(markdbobject)
            Next
        Next

        Dim bh As BH = GetMaxBH(dbobjects)
        ' The symbols' objects are only measured, so each is released with the collection.
        For Each markdbobject As DBObject In dbobjects
            markdbobject.Dispose()
        Next
        dbobjects.Dispose()

        Return bh

    End Function

    ''' <summary>
    ''' Merges the geometric extents of all objects into one box and returns its size along X and Y.
    ''' Sizes are only meaningful for objects built at angle zero, and callers place them all at one
    ''' spot so the box covers each one. Every item is cast to Entity by the loop.
    ''' </summary>
    Public Function GetMaxBH(ByVal DBObjects As DBObjectCollection) As BH

        Dim exts As Extents3d = New Autodesk.AutoCAD.DatabaseServices.Extents3d()

        For Each ent As Entity In DBObjects
            Try
                exts.AddExtents(ent.GeometricExtents())
            Catch ex As System.Exception
                ' GeometricExtents will throw an exception if
                ' there is no extent-contributing geometry
            End Try
        Next
        Dim b As BH = New BH()

        ' Base is the horizontal span and Height the vertical span of the merged box.
        b.Base_ud = exts.MaxPoint.X - exts.MinPoint.X
        b.Height_ud = exts.MaxPoint.Y - exts.MinPoint.Y

        Return b

    End Function

    ''' <summary>
    ''' Collects one column's strings from every row and measures them together; any value not
    ''' matched above, including notes, falls to Case Else and reads Notes.
    ''' </summary>
    Private Function GetMaxBHforColumn(ByVal col As Column, ByVal strLineDatas As List(Of StringLineData)) As BH

        Dim result As BH
        Dim names = New List(Of String)
        Select Case col

            Case Column.diameter
                For Each stringLineData As StringLineData In strLineDatas
                    names.Add(stringLineData.Diameter_cu)
                Next
                result = GetMaxBHforEntries(names)
            Case Column.length
                For Each stringLineData As StringLineData In strLineDatas
                    names.Add(stringLineData.Length_cu)
                Next
                result = GetMaxBHforEntries(names)
            Case Column.quantity
                For Each stringLineData As StringLineData In strLineDatas
                    names.Add(stringLineData.Quantity)
                Next
                result = GetMaxBHforEntries(names)
            Case Column.mass
                For Each stringLineData As StringLineData In strLineDatas
                    names.Add(stringLineData.Mass_cu)
                Next
                result = GetMaxBHforEntries(names)
            Case Column.percentage
                For Each stringLineData As StringLineData In strLineDatas
                    names.Add(stringLineData.Percent)
                Next
                result = GetMaxBHforEntries(names)
            Case Else
                For Each stringLineData As StringLineData In strLineDatas
                    names.Add(stringLineData.Notes)
                Next
                result = GetMaxBHforEntries(names)
        End Select

        Return result

    End Function

    ''' <summary>
    ''' Takes the larger base and the larger height separately, so the result can combine dimensions
    ''' from two different inputs.
    ''' </summary>
    Private Function maxBH(ByVal BH1 As BH, ByVal BH2 As BH) As BH
        Dim BH3 As BH = New BH()
        BH3.Base_ud = Math.Max(BH1.Base_ud, BH2.Base_ud)
        BH3.Height_ud = Math.Max(BH1.Height_ud, BH2.Height_ud)

        Return BH3

    End Function

    ''' <summary>
    ''' Turns inputs into numeric rows sorted by mark, computes each row's mass from diameter and
    ''' total bar length, then each row's share of the total mass.
    ''' </summary>
    Private Function GetLineDatas(ByVal BBSInputs As List(Of BBSInput)) As List(Of LineData)

        Dim sortedList As SortedList(Of Integer, BBSInput) = Me.GetSortedBBSInputs(BBSInputs)
        Dim lineDatas As List(Of LineData) = New List(Of LineData)

        ' Values of the sorted list are enumerated in key order, ascending mark number.
        For Each bbsinput As BBSInput In sortedList.Values
            Dim lineData As LineData = New LineData()
            lineData.MarkNumber = bbsinput.Mark.MarkNumber
            lineData.Diameter_mm = bbsinput.Mark.Diameter_mm
            lineData.IsVariable = bbsinput.IsVariable
            lineData.Rebar1 = bbsinput.Rebar1
            lineData.Rebar2 = bbsinput.Rebar2
            lineData.Length1_mm = bbsinput.Mark.StartLength_mm
            lineData.Length2_mm = bbsinput.Mark.EndLength_mm
            lineData.Quantity = bbsinput.Mark.NumberOfBars
            Dim length As Double
            ' A variable mark uses the average of start and end lengths; 10 bars from 1000 mm to
            ' 2000 mm give 10 × 1500 = 15000 mm.
            If lineData.IsVariable Then
                length = lineData.Quantity * (lineData.Length1_mm + lineData.Length2_mm) / 2
            Else
                length = lineData.Quantity * lineData.Length1_mm
            End If
            ' Diameter and length are converted from millimetres to metres before the factor is
            ' applied. The length already includes the bar count. For example, 10 mm bars
            ' totalling 2000 mm give 7850 × π × 0.01² / 4 × 2 ≈ 1.233 kg.
            lineData.Mass_kg = Constants.SteelWeight_kgm3 * Math.PI * (lineData.Diameter_mm / 1000) ^ 2 / 4 * (length / 1000)

            ' Notes pass through unchanged into the row.
            lineData.Notes = bbsinput.Mark.Notes
            lineDatas.Add(lineData)
        Next


        ' A separate pass runs after every mass is known, because each percentage needs the full
        ' total.
        Dim TotalMass_kg As Double

        For Each linedata As LineData In lineDatas
            TotalMass_kg = TotalMass_kg + linedata.Mass_kg
        Next


        For Each linedata In lineDatas
            ' When every mass is zero, for instance with zero quantities, percentages are set to 0
            ' instead of dividing by zero. Example: masses of 3 kg and 1 kg give 75 and 25.
            If TotalMass_kg <> 0 Then
                linedata.Percent = linedata.Mass_kg / TotalMass_kg * 100
            Else
                linedata.Percent = 0
            End If

        Next

        Return lineDatas

    End Function

    ''' <summary>
    ''' Renders each string as a one-line TextCell in the same fixed 2 by 2 box with its top-left at
    ''' (-1, 1) and angle zero, gathers all their objects and measures the merged extents. The cells
    ''' are disposed afterwards because they serve only for measuring.
    ''' </summary>
    Private Function GetMaxBHforEntries(ByVal strings As List(Of String)) As BH
        Dim dbobjects As DBObjectCollection = New DBObjectCollection()
        Dim bb As BoundingBox
        Dim height As Double = 1
        Dim pt As Point3d = New Point3d(-height, height, 0)
        bb = New BoundingBox(pt, 0, 2 * height, 2 * height)
        Dim strs As List(Of String) = New List(Of String)
        Dim cells As List(Of Cell) = New List(Of Cell)

        For Each str As String In strings
            strs.Clear()
            strs.Add(str)
            ' Every cell gets the same box, so all entries share one anchor and the merged extents
            ' span the widest and tallest.
            Dim cell As TextCell = New TextCell(Me.Database, bb, strs)
            cells.Add(cell)
            For Each textCellDBobject As DBObject In cell.DBObjects
                dbobjects.Add(textCellDBobject)
            Next
        Next
        Dim bh As BH = GetMaxBH(dbobjects)

        For Each cell As Cell In cells
            cell.Dispose()
        Next

        Return bh

    End Function

    ''' <summary>
    ''' Measures a header: all lines of the list go into one TextCell in the fixed box, and the
    ''' Using block disposes the cell once measured.
    ''' </summary>
    Public Function GetMaxBHforTitle(ByVal strings As List(Of String)) As BH

        Dim bb As BoundingBox
        Dim height As Double = 1
        Dim pt As Point3d = New Point3d(-height, height, 0)
        bb = New BoundingBox(pt, 0, 2 * height, 2 * height)


        Using cell As TextCell = New TextCell(Me.Database, bb, strings)
            GetMaxBHforTitle = Me.GetMaxBH(cell.DBObjects)
        End Using


    End Function

    ''' <summary>
    ''' Formats each numeric row into display strings using the current unit and digit options; mark
    ''' number, rebars, variable flag and notes pass through unchanged.
    ''' </summary>
    Private Function GetStringLineDatas(ByVal lineDatas As List(Of LineData)) As List(Of StringLineData)

        Dim strLineDatas As List(Of StringLineData) = New List(Of StringLineData)

        For Each lineData As LineData In lineDatas
            Dim strLineData As StringLineData = New StringLineData()
            strLineData.MarkNumber = lineData.MarkNumber
            ' Metric diameters are the diameter symbol followed by the value converted from
            ' millimetres and rounded to the option's digits.
            If Not Options.Current.Units.UseImperialBarSizes Then
                strLineData.Diameter_cu = Options.Current.Mark.DiameterSymbol + Math.Round(Units.Convert(lineData.Diameter_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit), Options.Current.Digits.RebarDiameterDigits).ToString()
            Else
                ' Imperial diameters are "#" followed by the bar size from the conversion.
                strLineData.Diameter_cu = "#" + Units.ConvertToImperialBarSize_imp(lineData.Diameter_mm).ToString()
            End If

            strLineData.IsVariable = lineData.IsVariable
            strLineData.Rebar1 = lineData.Rebar1
            strLineData.Rebar2 = lineData.Rebar2
            If Options.Current.Units.DisplayImperialTotalLength Then
                ' Imperial display uses the dimension's own text; otherwise the length is
                ' converted from millimetres and rounded.
                Dim impDimension As ImperialDimension = New ImperialDimension(lineData.Length1_mm, UnitsValue.Millimeters, Options.Current.Digits.ImperialTotalLengthPrecision)
                strLineData.Length_cu = impDimension.Text
            Else
                strLineData.Length_cu = Math.Round(Units.Convert(lineData.Length1_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString()
            End If

            ' A variable mark shows start and end lengths joined by "~", for instance "1500~2000"
            ' when millimetres are displayed.
            If lineData.IsVariable Then
                If Options.Current.Units.DisplayImperialTotalLength Then
                    Dim impDimension As ImperialDimension = New ImperialDimension(lineData.Length2_mm, UnitsValue.Millimeters, Options.Current.Digits.ImperialTotalLengthPrecision)
                    strLineData.Length_cu += "~"
                    strLineData.Length_cu += impDimension.Text
                Else
                    strLineData.Length_cu += "~"
                    strLineData.Length_cu += Math.Round(Units.Convert(lineData.Length2_mm, UnitsValue.Millimeters, Options.Current.Units.RebarTotalLengthUnit), Options.Current.Digits.RebarTotalLengthDigits).ToString
                End If

            End If

            strLineData.Quantity = lineData.Quantity.ToString()
            ' Mass is converted from kilograms and rounded to the single-rebar digits option.
            strLineData.Mass_cu = Math.Round(Units.Convert(lineData.Mass_kg, UnitsOfMass.Kilograms, Options.Current.Units.UnitOfMass), Options.Current.Digits.SingleRebarMassDigits).ToString()
            ' Percentage is rounded to one decimal and given a "%" suffix, so 33.333 becomes
            ' "33.3%".
            strLineData.Percent = Math.Round(lineData.Percent, 1).ToString() + "%"
            strLineData.Notes = lineData.Notes
            strLineDatas.Add(strLineData)
        Next


        Return strLineDatas

    End Function

    ''' <summary>
    ''' Sums the row masses in kilograms; the same masses give the percentages, so the displayed
    ''' shares relate to this total.
    ''' </summary>
    Private Function getTotalMass_kg(ByVal lineDatas As List(Of LineData)) As Double

        Dim totalMass As Double = 0

        For Each lineData As LineData In lineDatas
            totalMass = totalMass + lineData.Mass_kg
        Next

        Return totalMass

    End Function

    ''' <summary>
    ''' Draws every stored cell in creation order with this table's database; BTRName is passed
    ''' unchanged to each cell.
    ''' </summary>
    Public Sub DrawMe(ByVal BTRName As String)

        For Each cell As Cell In Me.Cells
            cell.DrawMe(Me.Database, BTRName)
        Next

    End Sub

#End Region

#Region "Nested classes"
    'Column titles of the Bar Bending Schedule
    Public Class Titles

        ''' <summary>
        ''' Each header property builds a new list on every read, one element per text line; line
        ''' counts set the title row height, and unit parts follow the options current at read time.
        ''' </summary>
        Public Shared ReadOnly Property Mark As List(Of String)
            Get
                Return New List(Of String) From {"Mark"}
            End Get
        End Property

        Public Shared ReadOnly Property Diameter As List(Of String)
            Get
                Dim output As List(Of String) = New List(Of String)
                ' Metric headers show the diameter symbol and the unit in brackets; imperial bar
                ' sizes use a fixed two-line label.
                If Not Options.Current.Units.UseImperialBarSizes Then
                    output.Add(Options.Current.Mark.DiameterSymbol)
                    Dim unit As String = "["
                    unit += Units.ShortName(Options.Current.Units.RebarDiameterUnit)
                    unit += "]"
                    output.Add(unit)
                Else
                    output.Add("Imperial")
                    output.Add("bar size")
                End If

                Return output
            End Get
        End Property

        Public Shared ReadOnly Property Shape As List(Of String)
            Get
                ' The bracketed unit shows a feet-inch pattern when imperial local dimensions are
                ' on, else the local dimension unit's short name.
                Dim output As List(Of String) = New List(Of String) From {"Shape"}
                Dim unit As String = "["
                If Options.Current.Units.DisplayImperialLocalDimensions Then
                    unit += "ft'-in⅛"""
                Else
                    unit += Units.ShortName(Options.Current.Units.LocalDimensionUnit)
                End If
                unit += "]"
                output.Add(unit)

                Return output
            End Get
        End Property

        Public Shared ReadOnly Property Length As List(Of String)
            Get
                Dim output As List(Of String) = New List(Of String) From {"Length"}
                Dim unit As String = "["
                ' Follows the same option as length formatting in GetStringLineDatas, so the
                ' header unit matches the row values.
                If Options.Current.Units.DisplayImperialTotalLength Then
                    unit += "ft'-in⅛"""
                Else
                    unit += Units.ShortName(Options.Current.Units.RebarTotalLengthUnit)
                End If
                unit += "]"
                output.Add(unit)

                Return output
            End Get
        End Property

        Public Shared ReadOnly Property Quantity As List(Of String)
            Get
                Return New List(Of String) From {"QTY"}
            End Get
        End Property

        Public Shared ReadOnly Property Mass As List(Of String)
            Get
                Dim output As List(Of String) = New List(Of String) From {"Mass"}
                Dim unit As String = "["
                unit += Units.ShortName(Options.Current.Units.UnitOfMass)
                unit += "]"
                output.Add(unit)

                Return output
            End Get
        End Property

        Public Shared ReadOnly Property Percentage As List(Of String)
            Get
                Return New List(Of String) From {"% of", "total"}
            End Get
        End Property

        Public Shared ReadOnly Property Notes As List(Of String)
            Get
                Return New List(Of String) From {"Notes"}
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Measured size of content in drawing units: Base_ud along X and Height_ud along Y.
    ''' </summary>
    Public Class BH
        Public Base_ud As Double
        Public Height_ud As Double
    End Class


    ''' <summary>
    ''' Numeric row: diameter and lengths in millimetres, mass in kilograms, percentage from 0 to
    ''' 100; Length2_mm only counts when IsVariable is set.
    ''' </summary>
    Private Class LineData
        Public MarkNumber As Integer
        Public Diameter_mm As Double
        Public IsVariable As Boolean
        Public Rebar1 As Rebar
        Public Rebar2 As Rebar
        Public Length1_mm As Double
        Public Length2_mm As Double
        Public Quantity As Double
        Public Mass_kg As Double
        Public Percent As Double
        Public Notes As String
    End Class

    ''' <summary>
    ''' Display row whose strings are already converted, rounded and suffixed; they are measured and
    ''' drawn as they stand.
    ''' </summary>
    Public Class StringLineData
        Public MarkNumber As Integer
        Public Diameter_cu As String
        Public IsVariable As Boolean
        Public Rebar1 As Rebar
        Public Rebar2 As Rebar
        Public Length_cu As String
        Public Quantity As String
        Public Mass_cu As String
        Public Percent As String
        Public Notes As String
    End Class

    ''' <summary>
    ''' Selects the field GetMaxBHforColumn reads; mark and shape have no member because they are
    ''' sized separately.
    ''' </summary>
    Private Enum Column
        diameter
        length
        quantity
        mass
        percentage
        notes
    End Enum

#End Region

End Class
