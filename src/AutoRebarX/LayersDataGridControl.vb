Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Controls

    ''' <summary>
    ''' The grid of the Layers tab: one row per AutoRebar layer that Layers.GetId makes, with what
    ''' goes on it, its name and its colour index. WriteOptions gives the names and colours to
    ''' AutoRebarLayers, so every layer made from then on takes them.
    ''' </summary>
    Public Class LayersDataGridControl

        ''' <summary>
        ''' The AutoRebarLayers structures Layers.GetId reads, each with what goes on its layer.
        ''' </summary>
        Private Shared ReadOnly mLayers As New Dictionary(Of Type, String) From {
            {GetType(AutoRebarLayers.BarreDinamiche), "Rebars"},
            {GetType(AutoRebarLayers.BarreStatiche), "Rebar outlines"},
            {GetType(AutoRebarLayers.Marks), "Marks"},
            {GetType(AutoRebarLayers.ExplodedMarks), "Mark texts"},
            {GetType(AutoRebarLayers.Calls), "Callouts"},
            {GetType(AutoRebarLayers.ExplodedCalls), "Callout texts"},
            {GetType(AutoRebarLayers.BBS), "Bending schedules"},
            {GetType(AutoRebarLayers.ExplodedBBS), "Exploded bending schedules"},
            {GetType(AutoRebarLayers.SecBars), "Section bars"}}

        ''' <summary>
        ''' The names and colours AutoRebarLayers starts with, taken before anything changes them.
        ''' </summary>
        Private Shared ReadOnly mDefaults As List(Of Object()) = Rows()

        Private ReadOnly mGrid As DataGridView

        Public Sub New(grid As DataGridView)
            mGrid = grid
        End Sub

        Private Shared Function Rows() As List(Of Object())
            Return mLayers.Select(Function(l) New Object() {l.Value, l.Key.GetField("Name").GetValue(Nothing), l.Key.GetField("ColorIndex").GetValue(Nothing)}).ToList()
        End Function

        Private Sub Fill(values As List(Of Object()))
            If mGrid.Columns.Count = 0 Then
                mGrid.Columns.Add("Objects", "Objects")
                mGrid.Columns.Add("LayerName", "Layer name")
                mGrid.Columns.Add("Colour", "Colour index")
                mGrid.Columns(0).ReadOnly = True
            End If
            mGrid.Rows.Clear()
            For Each row In values
                mGrid.Rows.Add(row)
            Next
        End Sub

        Public Sub ReadOptions()
            Fill(Rows())
        End Sub

        Public Sub RestoreDefaults()
            Fill(mDefaults)
        End Sub

        Public Sub WriteOptions()
            Dim i = 0
            For Each layer In mLayers.Keys
                layer.GetField("Name").SetValue(Nothing, CStr(mGrid.Rows(i).Cells(1).Value))
                layer.GetField("ColorIndex").SetValue(Nothing, CShort(mGrid.Rows(i).Cells(2).Value))
                i += 1
            Next
        End Sub

    End Class

End Namespace
