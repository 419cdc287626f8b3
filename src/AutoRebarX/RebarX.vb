Imports SrcOptions = zalranex.AutoRebar.Options

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' The bar rules the newer files call under this name. They are those of Options.Current.Rebar
    ''' and Options.RebarLengthCalculationMode.
    ''' </summary>
    Public NotInheritable Class RebarX

        ''' <summary>
        ''' Options.RebarLengthCalculationMode under the names the settings dialog uses: the actual
        ''' (centreline) length, or the sum of the dimensions ("projected"). Values are shared, so
        ''' either enum reads the same stored setting.
        ''' </summary>
        Public Enum LengthCalculationMode
            ActualLength = SrcOptions.RebarLengthCalculationMode.ActualLength
            SumOfDimensions = SrcOptions.RebarLengthCalculationMode.SumOfDimensions
            ActualRebarLength = ActualLength
            RebarLength = ActualLength
            Actual = ActualLength
            SumOfTheLocalDimensionsX = SumOfDimensions
            Projected = SumOfDimensions
        End Enum

        ''' <summary>
        ''' The bend radius of a bar of diameter_ud, both in model units:
        ''' Options.Current.Rebar.BendingRadius_ud.
        ''' </summary>
        Public Shared Function GetBendingRadius_ud(diameter_ud As Double) As Double
            Return SrcOptions.Current.Rebar.BendingRadius_ud(diameter_ud)
        End Function

    End Class

    ''' <summary>
    ''' Options.RebarLengthCalculationMode under the name FormOptions.ReadStore compares it with.
    ''' </summary>
    Public Enum RebarLengthMode
        ActualLength = SrcOptions.RebarLengthCalculationMode.ActualLength
        SumOfDimensions = SrcOptions.RebarLengthCalculationMode.SumOfDimensions
        RebarLength = ActualLength
    End Enum

End Namespace
