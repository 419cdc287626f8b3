Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The offStirrup command: the stirrup at the concrete cover inside the two opposite corners of
    ''' the concrete section.
    ''' </summary>
    Public Class CommandX_StirrupX
        Inherits CommandX_Stirrup

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "offStirrup"
            End Get
        End Property

        Protected Overrides ReadOnly Property IsOffset As Boolean
            Get
                Return True
            End Get
        End Property

    End Class

End Namespace
