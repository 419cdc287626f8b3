Namespace Global.zalranex.AutoRebarX

    Public NotInheritable Class Crosshairs

        ''' <summary>
        ''' The path a row of section bars follows: a straight line, an arc, or a whole circle.
        ''' </summary>
        Public Enum Path
            Linear
            Ark
            Circular
        End Enum

    End Class

End Namespace
