''' <summary>
''' Stores the program's options as a flat binary file in a folder under the user's documents
''' directory. CreateDefaultOptionsFile writes Options.Defaults, WriteOptionsToFile writes
''' Options.Current, and ReadOptionsFromFile fills Options.Current. All three walk the same fixed
''' sequence of integers, booleans, doubles and strings, with no field names or markers, so a
''' value's position is the only thing linking it to its setting. Reading and writing both create
''' the default file first when none exists, and a failed read replaces the file with defaults and
''' reads it again.
''' </summary>
Public Class Files

    ''' <summary>
    ''' Joins the documents folder with the options directory name and creates that directory if it
    ''' is missing, so callers can open the file without checking the folder. This check runs on
    ''' every call, and the methods below call it several times each.
    ''' </summary>
    Public Shared Function OptionsFullPathFileName() As String
        Dim optionsDirectory = My.Computer.FileSystem.CombinePath(MyDocuments, Constants.OptionsDirectoryName)
        If Not My.Computer.FileSystem.DirectoryExists(optionsDirectory) Then
            My.Computer.FileSystem.CreateDirectory(optionsDirectory)
        End If
        Return My.Computer.FileSystem.CombinePath(optionsDirectory, Constants.OptionsFileName)
    End Function

    ''' <summary>
    ''' Falls back to the drive root when the special folder lookup throws
    ''' DirectoryNotFoundException; any other exception still propagates to the caller.
    ''' </summary>
    Public Shared ReadOnly Property MyDocuments As String
        Get
            Try
                Return My.Computer.FileSystem.SpecialDirectories.MyDocuments
            Catch ex As IO.DirectoryNotFoundException
                Return "C:\"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Writes each default in the binary order ReadOptionsFromFile reads back. Adding, removing,
    ''' moving or retyping a field here must be done the same way in ReadOptionsFromFile and
    ''' WriteOptionsToFile, or every later value is read from the wrong bytes.
    ''' </summary>
    Public Shared Sub CreateDefaultOptionsFile()
        ' FileMode.CreateNew throws IOException when the file already exists, so any old file is
        ' deleted first.
        If IO.File.Exists(OptionsFullPathFileName()) Then
            IO.File.Delete(OptionsFullPathFileName())
        End If
        '
        Dim fs As IO.FileStream = New IO.FileStream(OptionsFullPathFileName(), IO.FileMode.CreateNew)
        Dim writer As IO.BinaryWriter = New IO.BinaryWriter(fs)

        Try
            ' Fills the first integer slot; ReadOptionsFromFile reads these four bytes but does
            ' not use them.
            Dim language As Integer = 0
            writer.Write(language)
            '
            Dim layoutUnit As Integer = Options.Defaults.Units.LayoutUnit
            ' Passing an Integer picks the four-byte Write overload, which matches the ReadInt32
            ' in the reader; the CInt calls below do the same for the other slots.
            writer.Write(layoutUnit)
            writer.Write(CInt(Options.Defaults.Units.ModelUnit))
            writer.Write(CInt(Options.Defaults.Units.LocalDimensionUnit))
            writer.Write(CInt(Options.Defaults.Units.RebarDiameterUnit))
            writer.Write(CInt(Options.Defaults.Units.RebarTotalLengthUnit))
            writer.Write(CInt(Options.Defaults.Units.SpacingUnit))
            writer.Write(CInt(Options.Defaults.Units.RangeUnit))
            writer.Write(CInt(Options.Defaults.Units.UnitOfMass))
            ' BinaryWriter writes each Boolean as a single byte, which ReadBoolean reads back.
            writer.Write(Options.Defaults.Units.UseImperialBarSizes)
            writer.Write(Options.Defaults.Units.DisplayImperialLocalDimensions)
            writer.Write(Options.Defaults.Units.DisplayImperialTotalLength)
            writer.Write(Options.Defaults.Units.DisplayImperialSpacing)
            writer.Write(Options.Defaults.Units.DisplayImperialRange)
            '
            writer.Write(Options.Defaults.Digits.LocalDimensionDigits)
            writer.Write(Options.Defaults.Digits.RebarDiameterDigits)
            writer.Write(Options.Defaults.Digits.RebarTotalLengthDigits)
            writer.Write(Options.Defaults.Digits.SpacingDigits)
            writer.Write(Options.Defaults.Digits.RangeDigits)
            writer.Write(Options.Defaults.Digits.SingleRebarMassDigits)
            '
            writer.Write(Options.Defaults.Scale)
            '
            writer.Write(Options.Defaults.Font.TypeFace)
            writer.Write(Options.Defaults.Font.Bold)
            writer.Write(Options.Defaults.Font.Italic)
            '
            writer.Write(Options.Defaults.Rebar.IncludeLocalDimensions)
            writer.Write(Options.Defaults.Rebar.IsOverruling)
            writer.Write(CInt(Options.Defaults.Rebar.Modality))
            writer.Write(CInt(Options.Defaults.Rebar.CrosstieHookAngle1))
            writer.Write(CInt(Options.Defaults.Rebar.CrosstieHookAngle2))
            writer.Write(Options.Defaults.Rebar.BendingDiameterMultiplier1)
            writer.Write(Options.Defaults.Rebar.BendingDiameterMultiplier2)
            writer.Write(Options.Defaults.Rebar.DiameterLimit_mm)
            writer.Write(Options.Defaults.Rebar.HookMinimumNetLength_mm)
            writer.Write(Options.Defaults.Rebar.HookMinimumNetLengthDiameterMultiplier)
            writer.Write(Options.Defaults.Rebar.HookMinimumTotalLength_mm)
            '
            writer.Write(CInt(Options.Defaults.SecBars.CrossHairs))
            '
            writer.Write(Options.Defaults.LocalDimension.TextHeight_pa)
            writer.Write(Options.Defaults.LocalDimension.UnitarOffset)
            writer.Write(Options.Defaults.LocalDimension.Hide45)
            writer.Write(Options.Defaults.LocalDimension.Hide90)
            writer.Write(Options.Defaults.LocalDimension.Hide135)
            writer.Write(Options.Defaults.LocalDimension.IncludeThickness)
            '
            writer.Write(Options.Defaults.Mark.TextHeight_pa)
            writer.Write(Options.Defaults.Mark.StartingMark)
            writer.Write(Options.Defaults.Mark.DisplayN)
            writer.Write(Options.Defaults.Mark.DisplayL)
            writer.Write(Options.Defaults.Mark.DisplayE)
            ' Strings are written with a length prefix, so the reader finds where the next value
            ' starts whatever the symbol's length.
            writer.Write(Options.Defaults.Mark.DiameterSymbol)
            writer.Write(Options.Defaults.Mark.SpacingSymbol)
            ' Converted to Integer so exactly four bytes are written, matching ReadInt32 in the
            ' reader.
            Dim rebarLengthModality As Integer = Options.Defaults.Mark.RebarLengthModality
            writer.Write(rebarLengthModality)
            '
            writer.Write(Options.Defaults.MarkCall.DisplayD)
            writer.Write(Options.Defaults.MarkCall.DisplayN)
            writer.Write(Options.Defaults.MarkCall.DisplayL)
            writer.Write(Options.Defaults.MarkCall.DisplayE)
            writer.Write(Options.Defaults.MarkCall.DisplayNotes)
            '
            writer.Write(Options.Defaults.Performance.RealTimeUpdates)
        Catch ex As Exception

        Finally
            ' Runs whether or not a Write threw, so the handle on the options file is released and
            ' later opens of the same path are not blocked.
            writer.Close()
            fs.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Fills Options.Current from the file in the exact slot order the two writers use, creating a
    ''' default file first when none exists.
    ''' </summary>
    Public Shared Sub ReadOptionsFromFile()
        If Not IO.File.Exists(OptionsFullPathFileName()) Then
            CreateDefaultOptionsFile()
        End If

        Dim fs As IO.FileStream = New IO.FileStream(OptionsFullPathFileName(), IO.FileMode.Open)
        Dim reader As IO.BinaryReader = New IO.BinaryReader(fs)

        Try
            ' The first integer is 0 from the defaults or the culture from WriteOptionsToFile; it
            ' is read only to move past it.
            Dim language As Integer = 0
            language = reader.ReadInt32()
            '
            Options.Current.Units.LayoutUnit = reader.ReadInt32()
            Options.Current.Units.ModelUnit = reader.ReadInt32()
            Options.Current.Units.LocalDimensionUnit = reader.ReadInt32()
            Options.Current.Units.RebarDiameterUnit = reader.ReadInt32()
            Options.Current.Units.RebarTotalLengthUnit = reader.ReadInt32()
            Options.Current.Units.SpacingUnit = reader.ReadInt32()
            Options.Current.Units.ExtensionUnit = reader.ReadInt32()
            Options.Current.Units.UnitOfMass = reader.ReadInt32()
            Options.Current.Units.UseImperialBarSizes = reader.ReadBoolean()
            Options.Current.Units.DisplayImperialLocalDimensions = reader.ReadBoolean()
            Options.Current.Units.DisplayImperialTotalLength = reader.ReadBoolean()
            Options.Current.Units.DisplayImperialSpacing = reader.ReadBoolean()
            Options.Current.Units.DisplayImperialRange = reader.ReadBoolean()
            '
            Options.Current.Digits.LocalDimensionDigits = reader.ReadInt32()
            Options.Current.Digits.RebarDiameterDigits = reader.ReadInt32()
            Options.Current.Digits.RebarTotalLengthDigits = reader.ReadInt32()
            Options.Current.Digits.SpacingDigits = reader.ReadInt32()
            Options.Current.Digits.RangeDigits = reader.ReadInt32()
            Options.Current.Digits.SingleRebarMassDigits = reader.ReadInt32()
            '
            Options.Current.Scale = reader.ReadDouble()
            '
            Options.Current.Font.TypeFace = reader.ReadString()
            Options.Current.Font.Bold = reader.ReadBoolean()
            Options.Current.Font.Italic = reader.ReadBoolean()
            '
            Options.Current.Rebar.IncludeLocalDimensions = reader.ReadBoolean()
            Options.Current.Rebar.IsOverruling = reader.ReadBoolean()
            Options.Current.Rebar.Modality = reader.ReadInt32()
            ' The hook angle slots come back as plain integers, the same width the writers store
            ' with CInt.
            Options.Current.Rebar.CrosstieHookAngle1 = reader.ReadInt32()
            Options.Current.Rebar.CrosstieHookAngle2 = reader.ReadInt32()
            Options.Current.Rebar.BendingDiameterMultiplier1 = reader.ReadDouble()
            Options.Current.Rebar.BendingDiameterMultiplier2 = reader.ReadDouble()
            Options.Current.Rebar.DiameterLimit_mm = reader.ReadDouble()
            Options.Current.Rebar.HookMinimumNetLength_mm = reader.ReadDouble()
            Options.Current.Rebar.HookMinimumNetLengthDiameterMultiplier = reader.ReadDouble()
            Options.Current.Rebar.HookMinimumTotalLength_mm = reader.ReadDouble()
            '
            Options.Current.SecBars.CrossHairs = reader.ReadInt32()
            '
            Options.Current.LocalDimension.TextHeight_pa = reader.ReadDouble()
            Options.Current.LocalDimension.UnitarOffset = reader.ReadDouble()
            Options.Current.LocalDimension.Hide45 = reader.ReadBoolean()
            Options.Current.LocalDimension.Hide90 = reader.ReadBoolean()
            Options.Current.LocalDimension.Hide135 = reader.ReadBoolean()
            Options.Current.LocalDimension.IncludeThickness = reader.ReadBoolean()
            '
            Options.Current.Mark.TextHeight_pa = reader.ReadDouble()
            Options.Current.Mark.StartingMark = reader.ReadInt32()
            Options.Current.Mark.DisplayN = reader.ReadBoolean()
            Options.Current.Mark.DisplayL = reader.ReadBoolean()
            Options.Current.Mark.DisplayE = reader.ReadBoolean()
            Options.Current.Mark.DiameterSymbol = reader.ReadString()
            Options.Current.Mark.SpacingSymbol = reader.ReadString()
            Options.Current.Mark.RebarLengthModality = reader.ReadInt32()
            '
            Options.Current.MarkCall.DisplayD = reader.ReadBoolean()
            Options.Current.MarkCall.DisplayN = reader.ReadBoolean()
            Options.Current.MarkCall.DisplayL = reader.ReadBoolean()
            Options.Current.MarkCall.DisplayE = reader.ReadBoolean()
            Options.Current.MarkCall.DisplayNotes = reader.ReadBoolean()
            '
            Options.Current.Performance.RealTimeUpdates = reader.ReadBoolean()
            '
            reader.Close()
            ' The streams are released here on success and in the Catch on failure, because this
            ' method has no Finally.
            fs.Close()
        Catch ex As Exception
            ' Closing must come before File.Delete, because the open FileStream keeps a handle on
            ' the file and the delete would fail.
            reader.Close()
            fs.Close()
            '
            IO.File.Delete(OptionsFullPathFileName())
            CreateDefaultOptionsFile()
            ReadOptionsFromFile()
        End Try
    End Sub

    ''' <summary>
    ''' Saves Options.Current in the slot order the reader expects, with the active culture in the
    ''' first integer slot.
    ''' </summary>
    Public Shared Sub WriteOptionsToFile()
        ' FileMode.Open throws FileNotFoundException for a missing file, so a default file is
        ' created first.
        If Not IO.File.Exists(OptionsFullPathFileName()) Then
            CreateDefaultOptionsFile()
        End If
        ' FileMode.Open leaves the stream at offset zero, so the values are written over the
        ' existing bytes from the start of the file.
        Dim fs As IO.FileStream = New IO.FileStream(OptionsFullPathFileName(), IO.FileMode.Open)
        Dim writer As IO.BinaryWriter = New IO.BinaryWriter(fs)

        Try
            ' Fills the slot the reader skips, keeping every later value at the position the
            ' reader expects.
            writer.Write(CInt(Options.Current.ActiveCulture))
            '
            writer.Write(CInt(Options.Current.Units.LayoutUnit))
            writer.Write(CInt(Options.Current.Units.ModelUnit))
            writer.Write(CInt(Options.Current.Units.LocalDimensionUnit))
            writer.Write(CInt(Options.Current.Units.RebarDiameterUnit))
            writer.Write(CInt(Options.Current.Units.RebarTotalLengthUnit))
            writer.Write(CInt(Options.Current.Units.SpacingUnit))
            writer.Write(CInt(Options.Current.Units.ExtensionUnit))
            writer.Write(CInt(Options.Current.Units.UnitOfMass))
            writer.Write(Options.Current.Units.UseImperialBarSizes)
            writer.Write(Options.Current.Units.DisplayImperialLocalDimensions)
            writer.Write(Options.Current.Units.DisplayImperialTotalLength)
            writer.Write(Options.Current.Units.DisplayImperialSpacing)
            writer.Write(Options.Current.Units.DisplayImperialRange)
            '
            writer.Write(Options.Current.Digits.LocalDimensionDigits)
            writer.Write(Options.Current.Digits.RebarDiameterDigits)
            writer.Write(Options.Current.Digits.RebarTotalLengthDigits)
            writer.Write(Options.Current.Digits.SpacingDigits)
            writer.Write(Options.Current.Digits.RangeDigits)
            writer.Write(Options.Current.Digits.SingleRebarMassDigits)
            '
            writer.Write(Options.Current.Scale)
            '
            writer.Write(Options.Current.Font.TypeFace)
            writer.Write(Options.Current.Font.Bold)
            writer.Write(Options.Current.Font.Italic)
            '
            writer.Write(Options.Current.Rebar.IncludeLocalDimensions)
            writer.Write(Options.Current.Rebar.IsOverruling)
            writer.Write(CInt(Options.Current.Rebar.Modality))
            writer.Write(CInt(Options.Current.Rebar.CrosstieHookAngle1))
            writer.Write(CInt(Options.Current.Rebar.CrosstieHookAngle2))
            writer.Write(Options.Current.Rebar.BendingDiameterMultiplier1)
            writer.Write(Options.Current.Rebar.BendingDiameterMultiplier2)
            writer.Write(Options.Current.Rebar.DiameterLimit_mm)
            writer.Write(Options.Current.Rebar.HookMinimumNetLength_mm)
            writer.Write(Options.Current.Rebar.HookMinimumNetLengthDiameterMultiplier)
            writer.Write(Options.Current.Rebar.HookMinimumTotalLength_mm)
            '
            writer.Write(CInt(Options.Current.SecBars.CrossHairs))
            '
            writer.Write(Options.Current.LocalDimension.TextHeight_pa)
            writer.Write(Options.Current.LocalDimension.UnitarOffset)
            writer.Write(Options.Current.LocalDimension.Hide45)
            writer.Write(Options.Current.LocalDimension.Hide90)
            writer.Write(Options.Current.LocalDimension.Hide135)
            writer.Write(Options.Current.LocalDimension.IncludeThickness)
            '
            writer.Write(Options.Current.Mark.TextHeight_pa)
            writer.Write(Options.Current.Mark.StartingMark)
            writer.Write(Options.Current.Mark.DisplayN)
            writer.Write(Options.Current.Mark.DisplayL)
            writer.Write(Options.Current.Mark.DisplayE)
            writer.Write(Options.Current.Mark.DiameterSymbol)
            writer.Write(Options.Current.Mark.SpacingSymbol)
            Dim rebarLengthModality As Integer = Options.Current.Mark.RebarLengthModality
            writer.Write(rebarLengthModality)
            '
            writer.Write(Options.Current.MarkCall.DisplayD)
            writer.Write(Options.Current.MarkCall.DisplayN)
            writer.Write(Options.Current.MarkCall.DisplayL)
            writer.Write(Options.Current.MarkCall.DisplayE)
            writer.Write(Options.Current.MarkCall.DisplayNotes)
            '
            writer.Write(Options.Current.Performance.RealTimeUpdates)
        Catch ex As Exception

        Finally
            ' Runs even when a Write threw; closing the writer flushes its buffered bytes and
            ' closes fs as well.
            writer.Close()
            fs.Close()
        End Try
    End Sub
End Class
