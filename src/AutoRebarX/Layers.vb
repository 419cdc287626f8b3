Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX

    ''' <summary>
    ''' The layers AutoRebar draws on, asked for by what goes on them. The names and colours are
    ''' AutoRebarLayers', and so is the making of a layer.
    ''' </summary>
    Public NotInheritable Class Layers

        ''' <summary>
        ''' What goes on a layer. Keys with no AutoRebarLayers counterpart get the layer
        ''' "AutoRebar - " followed by the key's name.
        ''' </summary>
        Public Enum Key
            ''' <summary>A bar drawn as one overruled polyline.</summary>
            AutoRebar
            ''' <summary>A polyline made a bar by polRebar: the same layer as AutoRebar.</summary>
            Rebar
            ''' <summary>The outline of a bar drawn as plain entities.</summary>
            BarContour
            ''' <summary>What the Chair command draws without a layer of its own.</summary>
            chair
            ''' <summary>The overruled line of a mark.</summary>
            Mark
            ''' <summary>The texts and bubble of a mark drawn as plain entities.</summary>
            MarkObjects
            ''' <summary>The overruled line of a callout.</summary>
            Lines
            ''' <summary>The texts of a callout drawn as plain entities.</summary>
            Marks
            ''' <summary>The bending schedule's block and cells.</summary>
            BOQ
            ''' <summary>The pieces of an exploded bending schedule.</summary>
            Cartiglio
            ''' <summary>The overruled point of a section bar.</summary>
            SecBarCrossHairs
            ''' <summary>The overruled line of a row of section bars.</summary>
            sectionBars
            ''' <summary>The hidden bars of a row of section bars.</summary>
            hiddenBars
            ''' <summary>The circle and crosshair lines of a section bar drawn as plain entities.</summary>
            invisible
            ''' <summary>The lines TraceLinks draws between linked objects.</summary>
            Links
            ''' <summary>The circles TraceConflicts draws round marks whose number is used for different bars.</summary>
            Conflicts
        End Enum

        ''' <summary>
        ''' The id of the layer for layerKey in database. The layer is made if missing, and thawed
        ''' and unlocked if it is frozen or locked (AutoRebarLayers.Controlla).
        ''' </summary>
        Public Shared Function GetId(database As Database, layerKey As Key) As ObjectId
            Dim name As String
            Dim colorIndex As Short
            Select Case layerKey
                Case Key.AutoRebar, Key.Rebar
                    name = AutoRebarLayers.BarreDinamiche.Name
                    colorIndex = AutoRebarLayers.BarreDinamiche.ColorIndex
                Case Key.BarContour
                    name = AutoRebarLayers.BarreStatiche.Name
                    colorIndex = AutoRebarLayers.BarreStatiche.ColorIndex
                Case Key.Mark
                    name = AutoRebarLayers.Marks.Name
                    colorIndex = AutoRebarLayers.Marks.ColorIndex
                Case Key.MarkObjects
                    name = AutoRebarLayers.ExplodedMarks.Name
                    colorIndex = AutoRebarLayers.ExplodedMarks.ColorIndex
                Case Key.Lines
                    name = AutoRebarLayers.Calls.Name
                    colorIndex = AutoRebarLayers.Calls.ColorIndex
                Case Key.Marks
                    name = AutoRebarLayers.ExplodedCalls.Name
                    colorIndex = AutoRebarLayers.ExplodedCalls.ColorIndex
                Case Key.BOQ
                    name = AutoRebarLayers.BBS.Name
                    colorIndex = AutoRebarLayers.BBS.ColorIndex
                Case Key.Cartiglio
                    name = AutoRebarLayers.ExplodedBBS.Name
                    colorIndex = AutoRebarLayers.ExplodedBBS.ColorIndex
                Case Key.SecBarCrossHairs, Key.sectionBars
                    name = AutoRebarLayers.SecBars.Name
                    colorIndex = AutoRebarLayers.SecBars.ColorIndex
                Case Else
                    ' 7 (white) is the colour a new layer has in AutoCAD.
                    name = "AutoRebar - " & layerKey.ToString()
                    colorIndex = 7
            End Select
            Return AutoRebarLayers.Controlla(database, {name}, {colorIndex})(0)
        End Function

    End Class

End Namespace
