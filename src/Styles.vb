' Finds or creates the drawing's AutoRebar text style and sets its font from the current options.
' Id returns the style's ObjectId, creating the style when absent; Update calls Id on the active
' document, so it works whether or not the style exists, then writes the font again.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Friend Class Styles
    Public Structure TextStyle
        Public Const Name As String = "AutoRebar"
        Private mReserved As Byte
        Public Shared Function Id(database As Database) As ObjectId
            Using transaction = database.TransactionManager.StartTransaction
                Dim textStyleTable = TryCast(transaction.GetObject(database.TextStyleTableId, OpenMode.ForRead), TextStyleTable)
                ' When the style exists, the read-only transaction is committed and its id
                ' returned, leaving the record untouched.
                If textStyleTable.Has(TextStyle.Name) Then
                    Dim result = textStyleTable(TextStyle.Name)
                    transaction.Commit()
                    Return result
                End If
                ' The table is opened for write only when a record must be added.
                textStyleTable.UpgradeOpen()
                ' A text height of 0 lets each text object using the style set its own height.
                Dim textStyleTableRecord As TextStyleTableRecord = New TextStyleTableRecord With {
                        .Name = TextStyle.Name,
                        .Annotative = AnnotativeStates.False,
                        .TextSize = 0
                    }

                Dim fontDescriptor As FontDescriptor = New FontDescriptor(Options.Current.Font.TypeFace, Options.Current.Font.Bold, Options.Current.Font.Italic, 0, 0)
                ' A font the database rejects is ignored, so the style is still added with its
                ' default font.
                Try
                    textStyleTableRecord.Font = fontDescriptor
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                End Try

                textStyleTable.Add(textStyleTableRecord)
                transaction.AddNewlyCreatedDBObject(textStyleTableRecord, True)
                transaction.Commit()
                Return textStyleTableRecord.Id
            End Using
        End Function

        Public Shared Sub Update()
            Dim document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using transaction = document.TransactionManager.StartTransaction
                Dim textStyleTable = CType(document.Database.TextStyleTableId.GetObject(OpenMode.ForRead), TextStyleTable)
                ' Id runs its own transaction nested in this one and commits it before the record
                ' is opened for write here.
                Dim textStyleTableRecord = CType(TextStyle.Id(document.Database).GetObject(OpenMode.ForWrite), TextStyleTableRecord)

                Dim fontDescriptor As FontDescriptor = New FontDescriptor(Options.Current.Font.TypeFace, Options.Current.Font.Bold, Options.Current.Font.Italic, 0, 0)
                Try
                    textStyleTableRecord.Font = fontDescriptor
                Catch ex As Exception
                End Try
                ' Without this commit, leaving the Using block would roll back the font change.
                transaction.Commit()
            End Using
        End Sub
    End Structure
End Class
