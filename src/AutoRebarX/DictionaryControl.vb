Namespace Global.zalranex.AutoRebarX.Controls

    ''' <summary>
    ''' The place on the BBS tab for the words of the bending schedule. The drawing code reads no
    ''' dictionary (BBS.Titles are fixed English words), so this control holds nothing, and
    ''' reading, resetting or writing the settings leaves it as it is.
    ''' </summary>
    Public Class DictionaryControl
        Inherits UserControl

        Public Sub ReadStore()
        End Sub

        Public Sub ReadDefaults()
        End Sub

        Public Sub WriteStore()
        End Sub

    End Class

End Namespace
