Namespace Global.zalranex.AutoRebarX.Controls

    ''' <summary>
    ''' The place on the BBS tab for the format of the bending schedule. The drawing code reads no
    ''' schedule format beyond the scale, the gap and the bar shape sizes that the tab's own boxes
    ''' hold (BBS.vb draws fixed columns and titles), so this control holds nothing, and reading,
    ''' resetting or writing the settings leaves it as it is.
    ''' </summary>
    Public Class BBSFormatter
        Inherits UserControl

        Public Sub ReadStore()
        End Sub

        Public Sub ReadDefaults(culture As UnitsX.Culture)
        End Sub

        Public Sub WriteStore()
        End Sub

    End Class

End Namespace
