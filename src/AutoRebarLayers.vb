' Defines the names and colour indexes of the drawing layers the program uses and makes sure those
' layers exist in a database. ControllaTutti collects every name and colour from the nested
' structures into two parallel arrays and passes them to Controlla. Controlla creates any missing
' layer, thaws and unlocks each one inside a single transaction, and returns their ids. The arrays
' pair up by position, so a new layer must be added to both at the same index.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Public Class AutoRebarLayers
    ''' <summary>
    ''' Each nested structure is only a holder for two shared fields, a layer name and a colour
    ''' index. The fields are not ReadOnly, so changing them at run time changes what later calls
    ''' create.
    ''' </summary>
    Public Structure BarreDinamiche
        Public Shared Name As String = "AutoRebar - Rebars"
        Public Shared ColorIndex As Short = 4 ' CYAN
    End Structure

    Public Structure BarreStatiche
        Public Shared Name As String = "AutoRebar - exploded Rebars"
        Public Shared ColorIndex As Short = 4 ' CYAN
    End Structure

    Public Structure SimboliAnnotazioni
        Public Shared Name As String = "AutoRebar - annotations"
        Public Shared ColorIndex As Short = 7 ' WHITE
    End Structure

    Public Structure Marks
        Public Shared Name As String = "AutoRebar - Marks"
        Public Shared ColorIndex As Short = 1 ' RED
    End Structure

    Public Structure ExplodedMarks
        Public Shared Name As String = "AutoRebar - exploded Marks"
        Public Shared ColorIndex As Short = 7 ' WHITE
    End Structure

    Public Structure BBS
        Public Shared Name As String = "AutoRebar - BBS"
        Public Shared ColorIndex As Short = 2 ' YELLOW
    End Structure

    Public Structure ExplodedBBS
        Public Shared Name As String = "AutoRebar - exploded BBS"
        Public Shared ColorIndex As Short = 7 ' WHITE
    End Structure

    Public Structure Calls
        Public Shared Name As String = "AutoRebar - Calls"
        Public Shared ColorIndex As Short = 3 ' GREEN
    End Structure

    Public Structure ExplodedCalls
        Public Shared Name As String = "AutoRebar - exploded Calls"
        Public Shared ColorIndex As Short = 7 ' WHITE
    End Structure

    Public Structure SecBars
        Public Shared Name As String = "AutoRebar - SecBars"
        Public Shared ColorIndex As Short = 4 ' CYAN
    End Structure

    Public Structure ExplodedSecBars
        Public Shared Name As String = "AutoRebar - exploded SecBars"
        Public Shared ColorIndex As Short = 4 ' CYAN
    End Structure

    Public Shared Sub ControllaTutti(ByVal databaseIn As Database)
        ' Position pairs name with colour, e.g. index 3 is Marks with colour 1 in listaColori; the
        ' ids returned by Controlla are not used here.
        Dim lista() As String = New String() {AutoRebarLayers.BarreDinamiche.Name, AutoRebarLayers.BarreStatiche.Name, AutoRebarLayers.SimboliAnnotazioni.Name, AutoRebarLayers.Marks.Name, AutoRebarLayers.ExplodedMarks.Name, AutoRebarLayers.BBS.Name, AutoRebarLayers.ExplodedBBS.Name, AutoRebarLayers.Calls.Name, AutoRebarLayers.ExplodedCalls.Name, AutoRebarLayers.SecBars.Name, AutoRebarLayers.ExplodedSecBars.Name}
        Dim listaColori As Short() = New Short() {AutoRebarLayers.BarreDinamiche.ColorIndex, AutoRebarLayers.BarreStatiche.ColorIndex, AutoRebarLayers.SimboliAnnotazioni.ColorIndex, AutoRebarLayers.Marks.ColorIndex, AutoRebarLayers.ExplodedMarks.ColorIndex, AutoRebarLayers.BBS.ColorIndex, AutoRebarLayers.ExplodedBBS.ColorIndex, AutoRebarLayers.Calls.ColorIndex, AutoRebarLayers.ExplodedCalls.ColorIndex, AutoRebarLayers.SecBars.ColorIndex, AutoRebarLayers.ExplodedSecBars.ColorIndex}
        Controlla(databaseIn, lista, listaColori)
    End Sub

    ''' <summary>
    ''' Makes sure each layer of lista exists, is thawed and is unlocked, all in one transaction,
    ''' and returns their ids in the order of lista. A missing layer gets the colour index at the
    ''' same position in listaColori.
    ''' </summary>
    Public Shared Function Controlla(ByVal databaseIn As Database, ByVal lista() As String, ByVal listaColori As Short()) As ObjectId()
        ' One slot per name; an empty lista gives an empty array, both loops are skipped and the
        ' transaction commits nothing.
        Dim ids(lista.Count - 1) As ObjectId

        Using tr As Transaction = databaseIn.TransactionManager.StartTransaction
            ' GetObject on an ObjectId opens through the top transaction, which is tr; the table
            ' is opened for read so that it is only upgraded when needed.
            Dim tLayer As LayerTable = DirectCast(databaseIn.LayerTableId.GetObject(OpenMode.ForRead), LayerTable)
            ' flag makes UpgradeOpen run at most once, and only if at least one layer is missing.
            Dim flag As Boolean = False
            For i As Integer = 1 To lista.Count
                If Not tLayer.Has(lista(i - 1)) Then
                    If flag = False Then
                        tLayer.UpgradeOpen()
                        flag = True
                    End If
                    Dim layerElement As New LayerTableRecord()
                    layerElement.Name = lista(i - 1)
                    ' The colour is taken from the same position in listaColori, so a listaColori
                    ' shorter than lista throws here for a missing layer.
                    layerElement.Color = Color.FromColorIndex(ColorMethod.None, listaColori(i - 1))
                    tLayer.Add(layerElement)
                    ' Registering the record with tr ties it to the transaction, so it is kept on
                    ' Commit and dropped if tr is disposed without committing.
                    tr.AddNewlyCreatedDBObject(layerElement, True)
                End If
            Next

            ' This runs after creation, so tLayer finds every name, including layers just
            ' added.
            For i As Integer = 1 To lista.Count
                ids(i - 1) = tLayer(lista(i - 1))
                Dim ltr As LayerTableRecord = DirectCast(ids(i - 1).GetObject(OpenMode.ForRead), LayerTableRecord)
                Dim changed As Boolean = False
                ' Open records are read-only, so each change upgrades the layer record to write
                ' first.
                If ltr.IsFrozen = True Then
                    ltr.UpgradeOpen()
                    ltr.IsFrozen = False
                    changed = True
                End If
                If ltr.IsLocked = True Then
                    ' A layer just thawed is already open for write.
                    If Not changed Then ltr.UpgradeOpen()
                    ltr.IsLocked = False
                    changed = True
                End If
                ' The active document's editor regenerates once for each layer that changed, while
                ' the transaction is still open.
                If changed = True Then Application.DocumentManager.MdiActiveDocument.Editor.Regen()
            Next
            ' Without Commit, leaving the Using block aborts tr and discards both the new layers
            ' and the thaw and unlock changes.
            tr.Commit()
        End Using
        Return ids
    End Function

End Class
