Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' Palette: shows the AutoRebar palette (PaletteStarter). While it is shown Rebar and polRebar
    ''' take the diameter and the special ends from it instead of asking.
    ''' </summary>
    Public Class CommandX_Palette
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "Palette"
            End Get
        End Property

        Protected Overrides Sub Implementation()
            PaletteX.PaletteStarter.Show()
        End Sub

    End Class

End Namespace
