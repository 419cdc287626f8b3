Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors

''' <summary>
''' Every helper opens its transaction from the given database's TransactionManager. Called inside
''' an outer transaction, they nest, and their changes last only if the outer one commits.
''' </summary>
Public Class Utility
    ''' <summary>
    ''' Add one AutoCAD entity to a BlockTableRecord
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entityIn"></param>
    ''' <param name="BTRNameIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToBTR(ByVal DBIn As Database, ByVal entityIn As Entity,
                                 ByVal BTRNameIn As String) As ObjectId
        ' The whole add runs in one transaction. Any failure disposes it uncommitted, which also
        ' undoes a BlockTableRecord created here.
        Using tr As Transaction = DBIn.TransactionManager.StartTransaction

            Try
                Dim btCurrent As BlockTable = CType(DBIn.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

                Dim btrTarget As BlockTableRecord = Nothing

                ' A name not present creates a new empty block definition with that name, so the
                ' entity always ends up somewhere.
                If btCurrent.Has(BTRNameIn) Then
                    btrTarget = CType(btCurrent(BTRNameIn).GetObject(OpenMode.ForWrite), BlockTableRecord)
                Else
                    btrTarget = New BlockTableRecord

                    btrTarget.Name = BTRNameIn

                    ' The table is opened ForRead and upgraded only when a record must be added.
                    btCurrent.UpgradeOpen()
                    btCurrent.Add(btrTarget)

                    tr.AddNewlyCreatedDBObject(btrTarget, True)
                End If

                ' The entity gets its ObjectId when appended. It must then be registered with the
                ' transaction, or it is never committed.
                btrTarget.AppendEntity(entityIn)

                tr.AddNewlyCreatedDBObject(entityIn, True)

                tr.Commit()

                Return entityIn.ObjectId

            Catch ex As System.Exception
                ' The original exception stays as InnerException. Because the Using block disposes
                ' the uncommitted transaction, nothing is kept.
                Throw New ApplicationException(String.Format("Utility.AddToBTR() failed to add {0} to {1}.", entityIn, BTRNameIn), ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Add one or more AutoCAD entities to a BlockTableRecord
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <param name="BTRNameIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToBTR(ByVal DBIn As Database, ByVal entitiesIn As List(Of Entity),
                                              ByVal BTRNameIn As String) As ObjectIdCollection
        ' Returned ids follow the order of entitiesIn. An empty list still creates a missing BTR
        ' and returns an empty collection.
        Dim myObjectIdCollection As New ObjectIdCollection
        Using tr As Transaction = DBIn.TransactionManager.StartTransaction

            Try
                Dim btCurrent As BlockTable = CType(DBIn.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

                Dim btrTarget As BlockTableRecord = Nothing

                If btCurrent.Has(BTRNameIn) Then
                    btrTarget = CType(btCurrent(BTRNameIn).GetObject(OpenMode.ForWrite), BlockTableRecord)
                Else
                    btrTarget = New BlockTableRecord

                    btrTarget.Name = BTRNameIn

                    btCurrent.UpgradeOpen()
                    btCurrent.Add(btrTarget)

                    tr.AddNewlyCreatedDBObject(btrTarget, True)
                End If

                For Each myentityIn As Entity In entitiesIn
                    btrTarget.AppendEntity(myentityIn)

                    tr.AddNewlyCreatedDBObject(myentityIn, True)

                    myObjectIdCollection.Add(myentityIn.Id)
                Next

                tr.Commit()

                Return myObjectIdCollection

            Catch ex As System.Exception
                Throw New ApplicationException(String.Format("AddToBTR() failed to add {0} to {1}.", entitiesIn, BTRNameIn), ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Add one or more AutoCAD entities to a BlockTableRecord
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <param name="BTRNameIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToBTR(ByVal DBIn As Database, ByVal entitiesIn As DBObjectCollection,
                                              ByVal BTRNameIn As String) As ObjectIdCollection
        ' Returned ids follow the order of entitiesIn. An empty collection still creates a missing
        ' BTR and returns an empty collection.
        Dim myObjectIdCollection As New ObjectIdCollection
        Using myTransaction As Transaction = DBIn.TransactionManager.StartTransaction

            Try
                Dim btCurrent As BlockTable = CType(DBIn.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

                Dim btrTarget As BlockTableRecord = Nothing

                If btCurrent.Has(BTRNameIn) Then
                    btrTarget = CType(btCurrent(BTRNameIn).GetObject(OpenMode.ForWrite), BlockTableRecord)
                Else
                    btrTarget = New BlockTableRecord

                    btrTarget.Name = BTRNameIn

                    btCurrent.UpgradeOpen()
                    btCurrent.Add(btrTarget)

                    myTransaction.AddNewlyCreatedDBObject(btrTarget, True)
                End If

                ' Each item is cast to Entity. Any other DBObject throws, and the whole add is
                ' rolled back.
                For Each myentityIn As Entity In entitiesIn
                    btrTarget.AppendEntity(myentityIn)

                    myTransaction.AddNewlyCreatedDBObject(myentityIn, True)

                    myObjectIdCollection.Add(myentityIn.Id)
                Next

                myTransaction.Commit()

                Return myObjectIdCollection

            Catch ex As System.Exception
                Throw New ApplicationException(String.Format("Utility.AddToBTR() failed to add {0} to {1}.", entitiesIn, BTRNameIn), ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Add an entiy to modelspace
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entityIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToModelSpace(ByVal DBIn As Database, ByVal entityIn As Entity) As ObjectId
        ' BlockTableRecord.ModelSpace is the name of the model space record in the block table.
        Return AddToBTR(DBIn, entityIn, BlockTableRecord.ModelSpace)
    End Function
    ''' <summary>
    ''' Add one or more entities to modelspace
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToModelSpace(ByVal DBIn As Database, ByVal entitiesIn As List(Of Entity)) As ObjectIdCollection
        Return AddToBTR(DBIn, entitiesIn, BlockTableRecord.ModelSpace)
    End Function
    ''' <summary>
    ''' Add one or more entities to modelspace
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToModelSpace(ByVal DBIn As Database, ByVal entitiesIn As DBObjectCollection) As ObjectIdCollection
        Return AddToBTR(DBIn, entitiesIn, BlockTableRecord.ModelSpace)
    End Function

    ''' <summary>
    ''' Add an entiy to paperspace
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entityIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToPaperSpace(ByVal DBIn As Database, ByVal entityIn As Entity) As ObjectId
        Return AddToBTR(DBIn, entityIn, BlockTableRecord.PaperSpace)
    End Function
    ''' <summary>
    ''' Add one or more entities to paperspace
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToPaperSpace(ByVal DBIn As Database, ByVal entitiesIn As List(Of Entity)) As ObjectIdCollection
        Return AddToBTR(DBIn, entitiesIn, BlockTableRecord.PaperSpace)
    End Function
    ''' <summary>
    ''' Add one or more entities to paperspace
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToPaperSpace(ByVal DBIn As Database, ByVal entitiesIn As DBObjectCollection) As ObjectIdCollection
        Return AddToBTR(DBIn, entitiesIn, BlockTableRecord.PaperSpace)
    End Function

    ''' <summary>
    ''' Add one or more AutoCAD entities to currentSpaceId
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToCurrentSpace(ByVal DBIn As Database, ByVal entitiesIn As List(Of Entity)) As ObjectIdCollection
        Dim myObjectIdCollection As New ObjectIdCollection
        Using tr As Transaction = DBIn.TransactionManager.StartTransaction
            ' CurrentSpaceId follows whichever space is active when the call runs. There is no Try
            ' here, so exceptions reach the caller unwrapped, and the undisposed work is not
            ' committed.
            Dim btCurrent As BlockTableRecord = CType(DBIn.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

            For Each myentityIn As Entity In entitiesIn
                btCurrent.AppendEntity(myentityIn)

                tr.AddNewlyCreatedDBObject(myentityIn, True)

                myObjectIdCollection.Add(myentityIn.Id)
            Next

            tr.Commit()
            Return myObjectIdCollection
        End Using
    End Function
    ''' <summary>
    ''' Add one AutoCAD entity to a currentSpaceId
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entityIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToCurrentSpace(ByVal DBIn As Database, ByVal entityIn As Entity) As ObjectId
        Using tr As Transaction = DBIn.TransactionManager.StartTransaction
            ' CurrentSpaceId follows whichever space is active when the call runs. There is no Try
            ' here, so exceptions reach the caller unwrapped, and the undisposed work is not
            ' committed.
            Dim btCurrent As BlockTableRecord = CType(DBIn.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)
            btCurrent.AppendEntity(entityIn)

            tr.AddNewlyCreatedDBObject(entityIn, True)

            tr.Commit()
            Return entityIn.ObjectId
        End Using
    End Function
    ''' <summary>
    ''' Add one or more AutoCAD entities to currentSpaceId
    ''' </summary>
    ''' <param name="DBIn"></param>
    ''' <param name="entitiesIn"></param>
    ''' <returns></returns>
    Public Overloads Shared Function AddToCurrentSpace(ByVal DBIn As Database, ByVal entitiesIn As DBObjectCollection) As ObjectIdCollection
        Dim myObjectIdCollection As New ObjectIdCollection

        Using tr As Transaction = DBIn.TransactionManager.StartTransaction
            Dim btCurrent As BlockTableRecord = CType(DBIn.CurrentSpaceId.GetObject(OpenMode.ForWrite), BlockTableRecord)

            For Each myentityIn As Entity In entitiesIn
                btCurrent.AppendEntity(myentityIn)

                tr.AddNewlyCreatedDBObject(myentityIn, True)

                myObjectIdCollection.Add(myentityIn.Id)
            Next

            tr.Commit()
            Return myObjectIdCollection
        End Using
    End Function

    ''' <summary>
    ''' erase an Entity
    ''' </summary>
    ''' <param name="objectId"></param>
    Public Overloads Shared Sub EraseEntity(ByVal objectId As ObjectId)
        ' Null, invalid or already erased ids are ignored, so calling this twice on the same id
        ' has no effect.
        If objectId.IsValid = False Or
               objectId.IsNull Or
               objectId.IsErased Then
            Exit Sub
        End If

        Dim myDatabase As Database = objectId.Database

        Using myTransaction As Transaction = myDatabase.TransactionManager.StartTransaction
            ' The object must be an Entity, or the cast throws.
            Dim myentity As Entity = CType(objectId.GetObject(OpenMode.ForWrite), Entity)
            myentity.Erase(True)
            myTransaction.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' erase an ObjectIdCollection
    ''' </summary>
    ''' <param name="myDatabase"></param>
    ''' <param name="myObjectIdCollection"></param>
    Public Overloads Shared Sub EraseEntity(ByVal myDatabase As Database, ByVal myObjectIdCollection As ObjectIdCollection)
        ' An empty collection returns before any transaction starts. Otherwise all erases are
        ' committed together.
        If myObjectIdCollection.Count = 0 Then Exit Sub

        Using myTransaction As Transaction = myDatabase.TransactionManager.StartTransaction
            For Each objId As ObjectId In myObjectIdCollection
                If objId.IsValid = False Or
               objId.IsNull Or
               objId.IsErased Then
                    Continue For
                End If

                Dim myentity As Entity = CType(objId.GetObject(OpenMode.ForWrite), Entity)
                myentity.Erase(True)
            Next

            myTransaction.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' erase a DBObjectCollection
    ''' </summary>
    ''' <param name="myDatabase"></param>
    ''' <param name="myDBObjectCollection"></param>
    Public Overloads Shared Sub EraseEntity(ByVal myDatabase As Database, ByVal myDBObjectCollection As DBObjectCollection)
        If myDBObjectCollection.Count = 0 Then Exit Sub

        Using myTransaction As Transaction = myDatabase.TransactionManager.StartTransaction
            For Each dBObject As Object In myDBObjectCollection
                ' Objects that are not in a database have a null Id and are skipped by the check
                ' below.
                Dim objId As ObjectId = CType(dBObject, DBObject).Id

                If objId.IsValid = False Or
               objId.IsNull Or
               objId.IsErased Then
                    Continue For
                End If

                Dim myentity As Entity = CType(objId.GetObject(OpenMode.ForWrite), Entity)
                myentity.Erase(True)
            Next

            myTransaction.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Returns a point in the global COORDINATE SYSTEM that is @myLocalPoint3d relative to the
    ''' CURRENT USER COORDINATE SYSTEM in @myDwg
    ''' </summary>
    ''' <param name="myLocalPoint3d"></param>
    ''' <param name="myDwg"></param>
    ''' <returns></returns>
    Public Shared Function ToGlobal(ByVal myLocalPoint3d As Point3d, ByVal myDwg As Document) As Point3d
        ' CurrentUserCoordinateSystem maps UCS coordinates to world coordinates, so applying it
        ' turns a local point into a world point.
        Return myLocalPoint3d.TransformBy(myDwg.Editor.CurrentUserCoordinateSystem)
    End Function
    ''' <summary>
    ''' Returns a vector in the global COORDINATE SYSTEM that is @myLocalVector3d relative to the
    ''' CURRENT USER COORDINATE SYSTEM in @myDwg
    ''' </summary>
    ''' <param name="myLocalVector3d"></param>
    ''' <param name="myDwg"></param>
    ''' <returns></returns>
    Public Shared Function ToGlobal(ByVal myLocalVector3d As Vector3d, ByVal myDwg As Document) As Vector3d
        ' Transforming a vector applies only the rotation and scale parts of the matrix, so the
        ' UCS origin has no effect.
        Return myLocalVector3d.TransformBy(myDwg.Editor.CurrentUserCoordinateSystem)
    End Function
    ''' <summary>
    ''' Returns an angle in the global COORDINATE SYSTEM that is @myLocalAngle relative to the
    ''' CURRENT USER COORDINATE SYSTEM in @myDwg
    ''' </summary>
    ''' <param name="myLocalAngle"></param>
    ''' <param name="myDwg"></param>
    ''' <returns></returns>
    Public Shared Function ToGlobal(ByVal myLocalAngle As Double, ByVal myDwg As Document) As Double
        ' The sum is not wrapped into [0, 2π). Example: a local π with a UCS angle of 3π/2 gives
        ' 5π/2.
        Return UcsAngle(myDwg) + myLocalAngle
    End Function

    ''' <summary>
    ''' Returns the point (@myGlobalPoint3d) in the global COORDINATE SYSTEM relative to the CURRENT
    ''' USER COORDINATE SYSTEM of @myDwg
    ''' </summary>
    ''' <param name="myGlobalPoint3d"></param>
    ''' <param name="myDwg"></param>
    ''' <returns></returns>
    Public Shared Function ToLocal(ByVal myGlobalPoint3d As Point3d, ByVal myDwg As Document) As Point3d
        ' The inverse matrix maps world coordinates back to UCS coordinates.
        Return myGlobalPoint3d.TransformBy(myDwg.Editor.CurrentUserCoordinateSystem.Inverse)
    End Function
    ''' <summary>
    ''' Returns the vector (@myGlobalVector3d) in the global COORDINATE SYSTEM relative to the CURRENT
    ''' USER COORDINATE SYSTEM of @myDwg
    ''' </summary>
    ''' <param name="myGlobalVector3d"></param>
    ''' <param name="myDwg"></param>
    ''' <returns></returns>
    Public Shared Function ToLocal(ByVal myGlobalVector3d As Vector3d, ByVal myDwg As Document) As Vector3d
        Return myGlobalVector3d.TransformBy(myDwg.Editor.CurrentUserCoordinateSystem.Inverse)
    End Function
    ''' <summary>
    ''' Returns the angle (@myGlobalAngle) in the global COORDINATE SYSTEM relative to the CURRENT
    ''' USER COORDINATE SYSTEM of @myDwg
    ''' </summary>
    ''' <param name="myGlobalAngle"></param>
    ''' <param name="myDwg"></param>
    ''' <returns></returns>
    Public Shared Function ToLocal(ByVal myGlobalAngle As Double, ByVal myDwg As Document) As Double
        ' The difference is not wrapped and can be negative. Example: 0 with a UCS angle of π/2
        ' gives −π/2.
        Return myGlobalAngle - UcsAngle(myDwg)
    End Function

    ''' <summary>
    ''' Return the angle between tha asse X of the CURRENT USER COORDINATE SYSTEM and the GLOBAL
    ''' COORDINATE SYSTEM, into the @myDwg
    ''' </summary>
    ''' <param name="myDocument"></param>
    ''' <returns></returns>
    Public Shared Function UcsAngle(ByVal myDocument As Document) As Double
        ' The angle of Database.Ucsxdir from world X, in [0, 2π). Example: Ucsxdir = (0,1,0) gives
        ' π/2.
        Return AngleFromVaToVb(Vector3d.XAxis,
                               myDocument.Database.Ucsxdir)
    End Function

    ''' <summary>
    ''' Returns the BULGE of a polyline's segment that make angle is @Angle_rad (RADIANTI)
    ''' </summary>
    ''' <param name="Angle_rad"></param>
    ''' <returns></returns>
    Public Shared Function GetBulgeForAngle(ByVal Angle_rad As Double) As Double
        ' With a = (π − A)/2, the value (1 − sin a)/cos a equals tan(A/4), which is the polyline
        ' bulge for an arc whose included angle is A. That angle is also the change of direction
        ' between the arc's end tangents. Example: A = π/2 gives tan(π/8) ≈ 0.414, and A = π gives
        ' a = 0 and a bulge of 1, a semicircle. The result has the sign of A, so a negative A
        ' gives a clockwise arc.
        Dim Rad_Angle_div2 As Double = (Math.PI - Angle_rad) / 2
        Return (1 - Math.Sin(Rad_Angle_div2)) / Math.Cos(Rad_Angle_div2)
    End Function
    ''' <summary>
    ''' Returns the length of a BULGE of a polyline's segment
    ''' </summary>
    ''' <param name="Angle_rad"></param>
    ''' <param name="raggio"></param>
    ''' <returns></returns>
    Public Shared Function GetBulgeDistanceForAngle(ByVal Angle_rad As Double, ByVal raggio As Double) As Double
        ' r / tan((π − A)/2) equals r·tan(A/2). That is the distance from each end of a fillet of
        ' radius r, turning by A, to the point where its two tangents meet. Example: A = π/2 and r
        ' = 10 give 10, and A = π/3 gives about 5.77. As A approaches π the tangents become
        ' parallel and the value grows without bound. Abs makes the result independent of the turn
        ' direction and of the sign of raggio.
        Dim Rad_Angle_div2 As Double = (Math.PI - Angle_rad) / 2
        Return Math.Abs(raggio / Math.Tan(Rad_Angle_div2))
    End Function

    ''' <summary>
    ''' Insert a block with no attributes and with XYZScale
    ''' </summary>
    ''' <param name="databaseIn"></param>
    ''' <param name="BTRToAddTo"></param>
    ''' <param name="InsPt"></param>
    ''' <param name="rotation"></param>
    ''' <param name="BlockName"></param>
    ''' <param name="XScale"></param>
    ''' <param name="YScale"></param>
    ''' <param name="ZScale"></param>
    ''' <returns></returns>
    Public Shared Overloads Function InsertBlock(ByVal databaseIn As Database, ByVal BTRToAddTo As String,
                                       ByVal InsPt As Point3d, ByVal rotation As Double, ByVal BlockName As String,
                                       ByVal XScale As Double, ByVal YScale As Double, ByVal ZScale As Double) As ObjectId
        Using tr As Transaction = databaseIn.TransactionManager.StartTransaction
            Dim btCurrent As BlockTable = databaseIn.BlockTableId.GetObject(OpenMode.ForRead)

            ' Either name being absent returns a null ObjectId and changes nothing.
            If Not btCurrent.Has(BlockName) Then Return Nothing
            If Not btCurrent.Has(BTRToAddTo) Then Return Nothing

            Dim TemplateBrt As BlockTableRecord = btCurrent(BlockName).GetObject(OpenMode.ForRead)

            Dim TargetBtr As BlockTableRecord = btCurrent(BTRToAddTo).GetObject(OpenMode.ForWrite)

            ' Rotation is in radians. Scale factors are applied as given, with no check for zero.
            Dim brInsert As BlockReference = New BlockReference(InsPt, TemplateBrt.Id) With {
                .ScaleFactors = New Scale3d(XScale, YScale, ZScale),
                .Rotation = rotation
            }

            TargetBtr.AppendEntity(brInsert)
            tr.AddNewlyCreatedDBObject(brInsert, True)

            Dim myAttributeCollection As AttributeCollection = brInsert.AttributeCollection

            ' Despite the summary, every AttributeDefinition in the definition gets an
            ' AttributeReference carrying its default value.
            For Each myObjId As ObjectId In TemplateBrt
                Dim myEnt As Entity = myObjId.GetObject(OpenMode.ForRead)

                If TypeOf myEnt Is AttributeDefinition Then
                    Dim AttDef As AttributeDefinition = CType(myEnt, AttributeDefinition)

                    Dim myAttributeReference As New AttributeReference
                    ' BlockTransform places each attribute by the insertion point, scale and
                    ' rotation of the new reference. The reference must already be appended to its
                    ' owner, which is why this loop runs after AppendEntity.
                    myAttributeReference.SetAttributeFromBlock(AttDef, brInsert.BlockTransform)

                    myAttributeCollection.AppendAttribute(myAttributeReference)
                    tr.AddNewlyCreatedDBObject(myAttributeReference, True)
                End If
            Next

            ' The id is read before Commit while the reference is still open.
            Dim CreatedBlockId = brInsert.Id

            tr.Commit()
            Return CreatedBlockId
        End Using
    End Function

    ''' <summary>
    ''' Insert a block from an external SOURCE
    ''' </summary>
    ''' <param name="destinationDBIn"></param>
    ''' <param name="sourceFileNameIn"></param>
    ''' <param name="newBlockNameIn"></param>
    ''' <returns></returns>
    Public Shared Function InsertBlockFromExternalModelSpace(ByVal destinationDBIn As Database,
                                                     ByVal sourceFileNameIn As String,
                                                     ByVal newBlockNameIn As String) As ObjectId


        Using tr As Transaction = destinationDBIn.TransactionManager.StartTransaction
            Dim currentBlockTable As BlockTable =
                                    destinationDBIn.BlockTableId.GetObject(OpenMode.ForRead)

            ' An existing block name returns a null ObjectId before the file is opened.
            If currentBlockTable.Has(newBlockNameIn) Then Return Nothing

            ' The source is read without a document and without a default drawing, which
            ' ReadDwgFile requires.
            Using sourceDatabase As New Database(False, True)
                Try
                    ' Any read failure, not only a missing file, shows this message and returns a
                    ' null ObjectId.
                    sourceDatabase.ReadDwgFile(sourceFileNameIn, FileOpenMode.OpenForReadAndAllShare, True, "")
                Catch ex As System.Exception
                    MsgBox("File " & sourceFileNameIn & " non trovato", MsgBoxStyle.OkOnly, "AutoRebar")
                    Return Nothing
                End Try

                ' Insert copies the source model space into a new block definition named
                ' newBlockNameIn. True keeps the source database unchanged.
                destinationDBIn.Insert(newBlockNameIn, sourceDatabase, True)

                Dim newBlockTableRecordId As ObjectId = currentBlockTable(newBlockNameIn)

                tr.Commit()

                Return newBlockTableRecordId
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Update the value of a <AttributeTag> of a block named <BlockName>
    ''' </summary>
    ''' <param name="BlockID"></param>
    ''' <param name="AttributeTag"></param>
    ''' <param name="AttributeValue"></param>
    Public Shared Sub UpdateAttributeValue(ByVal BlockID As ObjectId, ByVal AttributeTag As String, ByVal AttributeValue As String)
        Using tr As Transaction = BlockID.Database.TransactionManager.StartTransaction
            Dim myAttributeCollection As AttributeCollection =
                                            CType(BlockID.GetObject(OpenMode.ForRead), BlockReference).AttributeCollection

            For Each myAttributeReferenceId As ObjectId In myAttributeCollection
                Dim myAttributeReference As AttributeReference =
                                           CType(myAttributeReferenceId.GetObject(OpenMode.ForWrite), AttributeReference)

                ' Tags match case-insensitively. Only the first matching attribute is changed, and
                ' if none matches nothing changes.
                If myAttributeReference.Tag.Equals(AttributeTag, StringComparison.OrdinalIgnoreCase) Then
                    myAttributeReference.TextString = AttributeValue
                    Exit For
                End If
            Next

            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Update a number of <AttributeTagValue> of a block named <BlockName>
    ''' </summary>
    ''' <param name="BlockID"></param>
    ''' <param name="AttributeTagsValues"></param>
    Public Overloads Shared Sub UpdateAttributeValues(ByVal BlockID As ObjectId, ByVal AttributeTagsValues As Dictionary(Of String, String))
        Using tr As Transaction = BlockID.Database.TransactionManager.StartTransaction
            Dim myAttributeCollection As AttributeCollection = CType(BlockID.GetObject(OpenMode.ForRead), BlockReference).AttributeCollection

            For Each myAttributeReferenceId As ObjectId In myAttributeCollection
                Dim myAttributeReference As AttributeReference =
                                               CType(myAttributeReferenceId.GetObject(OpenMode.ForWrite), AttributeReference)

                ' The lookup uses the dictionary's own key comparer, so tag case sensitivity
                ' depends on how the caller built the dictionary. Every attribute whose tag
                ' matches is set, including duplicates.
                If AttributeTagsValues.ContainsKey(myAttributeReference.Tag) Then
                    myAttributeReference.TextString = AttributeTagsValues(myAttributeReference.Tag)
                End If
            Next

            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Update a set of sequential ordering <AttributeValues> of a block named <BlockName>
    ''' </summary>
    ''' <param name="BlockID"></param>
    ''' <param name="AttributeValues"></param>
    Public Overloads Shared Sub UpdateAttributeValues(ByVal BlockID As ObjectId, ByVal AttributeValues As List(Of String))
        Using tr As Transaction = BlockID.Database.TransactionManager.StartTransaction
            Dim myAttributeCollection As AttributeCollection = CType(BlockID.GetObject(OpenMode.ForRead), BlockReference).AttributeCollection

            ' Values are assigned by position in AttributeCollection order, not by tag. Extra
            ' values are ignored, and with fewer values the remaining attributes keep their text.
            ' Example: 3 attributes and 2 values set the first two.
            For i As Integer = 1 To myAttributeCollection.Count
                If i > AttributeValues.Count Then Exit For

                Dim myAttributeReference As AttributeReference =
                                               CType(myAttributeCollection(i - 1).GetObject(OpenMode.ForWrite), AttributeReference)

                myAttributeReference.TextString = AttributeValues(i - 1)
            Next

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Return the ObjectIdCollection of reference of a dynamic block
    ''' </summary>
    ''' <param name="databaseIn"></param>
    ''' <param name="dynamicBlockName"></param>
    ''' <returns></returns>
    Public Shared Function GetDynamicBlockReferenceIds(ByVal databaseIn As Database,
                                                       ByVal dynamicBlockName As String) As ObjectIdCollection

        Dim myReferencesOfDynamicBlock As New ObjectIdCollection

        Using tr As Transaction = databaseIn.TransactionManager.StartTransaction
            Dim blockTable As BlockTable =
                                    tr.GetObject(databaseIn.BlockTableId, OpenMode.ForRead)

            If Not blockTable.Has(dynamicBlockName) Then Return myReferencesOfDynamicBlock


            Dim blockTableRecord As BlockTableRecord =
                           blockTable(dynamicBlockName).GetObject(OpenMode.ForRead)

            'get reference
            For Each ObjId As ObjectId In blockTableRecord.GetBlockReferenceIds(False, False)
                myReferencesOfDynamicBlock.Add(ObjId)
            Next

            ' Once a dynamic block reference has its properties changed, it points to an anonymous
            ' block definition instead of the named one. References must therefore also be
            ' gathered from each anonymous definition this block owns.
            Dim anonymousBlockIds As ObjectIdCollection = blockTableRecord.GetAnonymousBlockIds

            For Each ObjId As ObjectId In anonymousBlockIds
                Dim dynBlockTableRecord As BlockTableRecord = ObjId.GetObject(OpenMode.ForRead)

                Dim referenceIds As ObjectIdCollection = dynBlockTableRecord.GetBlockReferenceIds(False, False)

                'get reference
                For Each RefId As ObjectId In referenceIds
                    myReferencesOfDynamicBlock.Add(RefId)
                Next
            Next

            tr.Commit()
        End Using

        Return myReferencesOfDynamicBlock
    End Function

    ''' <summary>
    ''' True if BTRName exist into db
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="BTRName"></param>
    ''' <returns></returns>
    Public Shared Function ContainsBTR(ByVal db As Database, ByVal BTRName As String) As Boolean
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim myBlockTable As BlockTable =
                    CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            If myBlockTable.Has(BTRName) Then
                tr.Commit()
                Return True
            Else
                tr.Commit()
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Add into db the new BTR <BTRName>
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="BTRName"></param>
    ''' <returns></returns>
    Public Shared Function AddBTR(ByVal db As Database, ByVal BTRName As String) As Boolean
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim myBlockTable As BlockTable =
                    CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            'if exist don't add
            If myBlockTable.Has(BTRName) Then
                tr.Commit()
                Return False
            End If

            myBlockTable.UpgradeOpen()

            Dim myBlockTableRecord As New BlockTableRecord
            myBlockTableRecord.Name = BTRName

            myBlockTable.Add(myBlockTableRecord)
            tr.AddNewlyCreatedDBObject(myBlockTableRecord, True)

            tr.Commit()
            Return True
        End Using
    End Function

    ''' <summary>
    ''' TRUE if BTR <BTRName> into db has BlockReferences
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="BTRName"></param>
    ''' <returns></returns>
    Public Shared Function ContainsBlockReferences(ByVal db As Database, ByVal BTRName As String) As Boolean
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim myBlockTable As BlockTable =
                    CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            If myBlockTable.Has(BTRName) Then
                ' directOnly = False also counts references nested inside other blocks. An unknown
                ' name gives False.
                Dim myObjectIdCollection As ObjectIdCollection =
                    CType(myBlockTable(BTRName).GetObject(OpenMode.ForRead), BlockTableRecord).GetBlockReferenceIds(False, False)

                If myObjectIdCollection.Count > 0 Then
                    tr.Commit()
                    Return True
                Else
                    tr.Commit()
                    Return False
                End If
            End If

            tr.Commit()
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Returns the Names of all layers in database
    ''' </summary>
    ''' <param name="DatabaseIn"></param>
    ''' <returns></returns>
    Public Shared Function GetLayerNames(ByVal DatabaseIn As Database) As List(Of String)
        ' The transaction is only read from and is disposed without Commit.
        Dim LayerNames As New List(Of String)

        Using tr As Transaction = DatabaseIn.TransactionManager.StartTransaction
            Dim mylayertable As LayerTable =
                DatabaseIn.LayerTableId.GetObject(OpenMode.ForRead)

            For Each layerId As ObjectId In mylayertable
                Dim mylayertablerecord As LayerTableRecord =
                    CType(layerId.GetObject(OpenMode.ForRead), LayerTableRecord)

                LayerNames.Add(mylayertablerecord.Name)
            Next

        End Using

        Return LayerNames
    End Function

    ''' <summary>
    ''' Add a new Layer
    ''' </summary>
    ''' <param name="databaseIn"></param>
    ''' <param name="nameIn"></param>
    ''' <param name="colorIn"></param>
    ''' <param name="lineTypeNameIn"></param>
    ''' <param name="lineWeightIn"></param>
    ''' <returns></returns>
    Public Shared Function AddLayer(ByVal databaseIn As Database, ByVal nameIn As String, ByVal colorIn As Color,
                                    ByVal lineTypeNameIn As String, ByVal lineWeightIn As LineWeight) As ObjectId


        Using tr As Transaction = databaseIn.TransactionManager.StartTransaction
            Dim layerTable As LayerTable =
                databaseIn.LayerTableId.GetObject(OpenMode.ForRead)

            ' An existing layer returns a null ObjectId untouched.
            If layerTable.Has(nameIn) Then Return Nothing

            layerTable.UpgradeOpen()

            Dim LayerTableRecord As New LayerTableRecord
            LayerTableRecord.Name = nameIn
            LayerTableRecord.Color = colorIn

            Dim linetypeTable As LinetypeTable =
                                            databaseIn.LinetypeTableId.GetObject(OpenMode.ForRead)

            ' An unknown linetype name leaves the layer with the linetype a new record gets by
            ' default.
            If linetypeTable.Has(lineTypeNameIn) Then LayerTableRecord.LinetypeObjectId = linetypeTable(lineTypeNameIn)

            LayerTableRecord.LineWeight = lineWeightIn

            Dim layerId As ObjectId = layerTable.Add(LayerTableRecord)
            tr.AddNewlyCreatedDBObject(LayerTableRecord, True)

            tr.Commit()
            Return layerId
        End Using
    End Function

    ''' <summary>
    ''' Clone a Block from SourceDatabase to TargetDatabase
    ''' </summary>
    ''' <param name="BlockName"></param>
    ''' <param name="SourceDatabase"></param>
    ''' <param name="TargetDatabase"></param>
    ''' <returns></returns>
    Public Function CloneBlock(ByVal BlockName As String,
                              ByVal SourceDatabase As Database, ByVal TargetDatabase As Database) As ObjectId
        Using tr As Transaction = TargetDatabase.TransactionManager.StartTransaction
            Dim TargetblockTable As BlockTable =
                    TargetDatabase.BlockTableId.GetObject(OpenMode.ForWrite)

            ' Existing names return a null ObjectId, and a name missing from the source does the
            ' same.
            If TargetblockTable.Has(BlockName) Then Return Nothing

            ' The source transaction is only read from and is never committed. It is disposed at
            ' the end of the Using block.
            Using trs As Transaction = SourceDatabase.TransactionManager.StartTransaction
                Dim SourceBlockTable As BlockTable =
                    SourceDatabase.BlockTableId.GetObject(OpenMode.ForRead)

                If Not SourceBlockTable.Has(BlockName) Then Return Nothing

                Dim SourceBlockTableRecord As BlockTableRecord =
                            SourceBlockTable(BlockName).GetObject(OpenMode.ForRead)

                'Clone blocks
                Dim objectIdMapping As New IdMapping
                Dim blockIds As New ObjectIdCollection From {SourceBlockTableRecord.ObjectId}
                ' The early return above means the block itself is never a duplicate here.
                ' DuplicateRecordCloning.Replace therefore acts on what the block depends on, such
                ' as layers, linetypes and nested blocks. Target records with the same names as
                ' those dependents are replaced by the source versions.
                TargetDatabase.WblockCloneObjects(blockIds, TargetblockTable.ObjectId, objectIdMapping,
                                                    DuplicateRecordCloning.Replace, False)

                tr.Commit()
                ' The IdMapping pairs each source id with its new target id, so this is the id of
                ' the new block definition in TargetDatabase.
                Return objectIdMapping(SourceBlockTableRecord.ObjectId).Value
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Clone a Layer from SourceDatabase to TargetDatabase
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <param name="SourceDatabase"></param>
    ''' <param name="TargetDatabase"></param>
    ''' <returns></returns>
    Public Function CloneLayer(ByVal LayerName As String,
                              ByVal SourceDatabase As Database, ByVal TargetDatabase As Database) As ObjectId
        Using tr As Transaction = TargetDatabase.TransactionManager.StartTransaction
            Dim TargetlayerTable As LayerTable =
                    TargetDatabase.LayerTableId.GetObject(OpenMode.ForWrite)

            ' Existing names return a null ObjectId, and a name missing from the source does the
            ' same.
            If TargetlayerTable.Has(LayerName) Then Return Nothing

            Using trs As Transaction = SourceDatabase.TransactionManager.StartTransaction
                Dim SourceLayerTable As LayerTable =
                    SourceDatabase.LayerTableId.GetObject(OpenMode.ForRead)

                If Not SourceLayerTable.Has(LayerName) Then Return Nothing

                Dim SourceLayerTableRecord As LayerTableRecord =
                            SourceLayerTable(LayerName).GetObject(OpenMode.ForRead)

                'Clone layer
                Dim objectIdMapping As New IdMapping
                Dim layerIds As New ObjectIdCollection From {SourceLayerTableRecord.ObjectId}
                ' Replace applies to the records this layer depends on, such as its linetype, when
                ' the target already has them by name.
                TargetDatabase.WblockCloneObjects(layerIds, TargetlayerTable.ObjectId, objectIdMapping,
                                                    DuplicateRecordCloning.Replace, False)

                tr.Commit()
                Return objectIdMapping(SourceLayerTableRecord.ObjectId).Value
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Clone a Linetype from SourceDatabase to TargetDatabase
    ''' </summary>
    ''' <param name="LinetypeName"></param>
    ''' <param name="SourceDatabase"></param>
    ''' <param name="TargetDatabase"></param>
    ''' <returns></returns>
    Public Function CloneLinetype(ByVal LinetypeName As String,
                              ByVal SourceDatabase As Database, ByVal TargetDatabase As Database) As ObjectId
        Using tr As Transaction = TargetDatabase.TransactionManager.StartTransaction
            Dim TargetlineTypeTable As LinetypeTable =
                    TargetDatabase.LinetypeTableId.GetObject(OpenMode.ForWrite)

            ' Existing names return a null ObjectId, and a name missing from the source does the
            ' same.
            If TargetlineTypeTable.Has(LinetypeName) Then Return Nothing

            Using trs As Transaction = SourceDatabase.TransactionManager.StartTransaction
                Dim SourceLinetypeTable As LinetypeTable =
                    SourceDatabase.LinetypeTableId.GetObject(OpenMode.ForRead)

                If Not SourceLinetypeTable.Has(LinetypeName) Then Return Nothing

                Dim SourceLinetypeTableRecord As LinetypeTableRecord =
                            SourceLinetypeTable(LinetypeName).GetObject(OpenMode.ForRead)

                'Clone linetype
                Dim objectIdMapping As New IdMapping
                Dim linetypeIds As New ObjectIdCollection From {SourceLinetypeTableRecord.ObjectId}
                TargetDatabase.WblockCloneObjects(linetypeIds, TargetlineTypeTable.ObjectId, objectIdMapping,
                                                    DuplicateRecordCloning.Replace, False)

                tr.Commit()
                Return objectIdMapping(SourceLinetypeTableRecord.ObjectId).Value
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Dividi una linea in <numOfSegments> punti equidistanti
    ''' </summary>
    ''' <param name="startPoint"></param>
    ''' <param name="endPoint"></param>
    ''' <param name="numOfSegments"></param>
    ''' <returns></returns>
    Public Shared Function DivideLine(ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal numOfSegments As Integer) As Point3dCollection
        Dim myLine As New Line3d(startPoint, endPoint)
        Dim myPoint3dCollection As New Point3dCollection
        ' The loop yields numOfSegments + 1 points, both ends included. Integer "/" in VB gives a
        ' Double. Example: 4 segments give parameters 0, 0.25, 0.5, 0.75 and 1. With 0, the single
        ' parameter is 0/0 (NaN). A negative value gives an empty collection.
        For numberOfPoint As Integer = 0 To numOfSegments
            myPoint3dCollection.Add(myLine.EvaluatePoint(numberOfPoint / numOfSegments))
        Next

        Return myPoint3dCollection
    End Function


    ''' <summary>
    ''' Returns the 2D projection of the points (Z=0)
    ''' </summary>
    ''' <param name="point3dIn"></param>
    ''' <returns></returns>
    Public Shared Function [To2d](ByVal point3dIn As Point3d) As Point2d
        ' Z is dropped, not projected along the UCS.
        Return New Point2d(point3dIn.X, point3dIn.Y)
    End Function

    ''' <summary>
    ''' Returns the 2D projection of the vectors (Z=0)
    ''' </summary>
    ''' <param name="vector3dIn"></param>
    ''' <returns></returns>
    Public Shared Function [To2d](ByVal vector3dIn As Vector3d) As Vector2d
        Return New Vector2d(vector3dIn.X, vector3dIn.Y)
    End Function

    ''' <summary>
    ''' Returns the 3D Z=0 projection of the points
    ''' </summary>
    ''' <param name="point2dIn"></param>
    ''' <returns></returns>
    Public Shared Function [To3d](ByVal point2dIn As Point2d) As Point3d
        ' Z is set to 0.
        Return New Point3d(point2dIn.X, point2dIn.Y, 0)
    End Function

    ''' <summary>
    ''' Returns the 3D Z=0 projection of the vectors
    ''' </summary>
    ''' <param name="vector2dIn"></param>
    ''' <returns></returns>
    Public Shared Function [To3d](ByVal vector2dIn As Vector2d) As Vector3d
        Return New Vector3d(vector2dIn.X, vector2dIn.Y, 0)
    End Function

    ''' <summary>
    ''' Returns the intersection of myLine2d and a line passing through @toBeProjectedPoint2d and perpendicular
    ''' @myLine2d.
    ''' </summary>
    ''' <param name="referencePoint2d"></param>
    ''' <param name="referenceVector2d"></param>
    ''' <param name="toBeProjectedPoint2d"></param>
    ''' <returns></returns>
    Public Shared Function PointIntercetto(ByVal referencePoint2d As Point2d, ByVal referenceVector2d As Vector2d, ByVal toBeProjectedPoint2d As Point2d) As Point2d
        ' Line2d is unbounded, so the foot of the perpendicular can lie anywhere along
        ' referenceVector2d.
        Return (New Line2d(referencePoint2d, referenceVector2d)).GetClosestPointTo(toBeProjectedPoint2d).Point
    End Function

    ''' <summary>
    ''' Returns the angle between va ad vb
    ''' </summary>
    ''' <param name="va"></param>
    ''' <param name="vb"></param>
    ''' <returns></returns>
    Public Shared Function AngleFromVaToVb(ByVal va As Vector3d, ByVal vb As Vector3d) As Double
        ' Measured counterclockwise about +Z, with a result in [0, 2π). Example: from X to Y gives
        ' π/2, and from Y to X gives 3π/2.
        Return va.GetAngleTo(vb, Vector3d.ZAxis)
    End Function

    ''' <summary>
    ''' Returns the angle between va ad vb (from -PI to +PI)
    ''' </summary>
    ''' <param name="va"></param>
    ''' <param name="vb"></param>
    ''' <returns></returns>
    Public Shared Function SignedAngleFromVaToVb(ByVal va As Vector3d, ByVal vb As Vector3d) As Double
        Dim rad_diff As Double = AngleFromVaToVb(va, vb)
        ' This maps (π, 2π) to (−π, 0), so the result lies in (−π, π]. Example: 3π/2 becomes −π/2,
        ' and exactly π stays π.
        If rad_diff > Math.PI Then
            'se è maggiore di PI greco allora l'angolo è negativo (-1 * (2 * PigGreco - rad_diff))
            Return -1 * (2 * Math.PI - rad_diff)
        Else
            Return rad_diff
        End If
    End Function


    ''' <summary>
    ''' Is point on Tangent (from FinalPoint) of PrevoiusTrait
    ''' </summary>
    ''' <param name="trattoPrecedente"></param>
    ''' <param name="Point"></param>
    ''' <returns></returns>
    Public Shared Function IsInLineaColTratto(ByVal trattoPrecedente As Section, ByVal Point As Point3d) As Boolean
        Dim FinalPoint As Point3d = trattoPrecedente.PointFinal
        Dim TangenteFinale As Vector3d = trattoPrecedente.TangenteFinal
        ' The tangent line is unbounded, so points behind PointFinal also count as in line.
        Dim TangentLine As New Line3d(FinalPoint, TangenteFinale)
        Return TangentLine.IsOn(Point)
    End Function


    ''' <summary>
    ''' Return true if Point1, Point2 and Point3 are on the same LineSegment
    ''' </summary>
    ''' <param name="point1"></param>
    ''' <param name="point2"></param>
    ''' <param name="point3"></param>
    ''' <returns></returns>
    Public Shared Function Sono3PuntiAllineati(ByVal point1 As Point3d, ByVal point2 As Point3d, ByVal point3 As Point3d) As Boolean
        ' Coincident point1 and point2 define no line, so any point3 is treated as aligned.
        If point2.IsEqualTo(point1) Then Return True

        Dim lineaTra2punti As Line3d = New Line3d(point1, point2)
        ' Line3d is unbounded, so point3 counts as aligned even when it lies outside the segment
        ' from point1 to point2. IsOn uses the global tolerance.
        Return lineaTra2punti.IsOn(point3)
    End Function

    ''' <summary>
    ''' Torna il MidPoint di un Arco.
    ''' Se l'angolo compreso tra le estremità supera i 180° allora va a prendere il punto di intersezione tra
    ''' il symmetricline Punto1-Punto2 e l'arco
    ''' </summary>
    ''' <param name="arco"></param>
    ''' <returns></returns>
    Public Shared Function MidPointOnArc(ByVal arco As CircularArc3d) As Point3d
        ' A zero radius means start, end and center coincide, so the center is returned directly.
        If arco.Radius = 0 Then
            'Nel caso in cui l'arco sia una circonferenza
            Return arco.Center
        Else
            Dim segmento As New LineSegment3d(arco.StartPoint, arco.EndPoint)
            Dim linea As Line3d
            ' When start and end are about π apart, the chord midpoint falls on the center, so a
            ' line from the center to it would have no direction. In that case the perpendicular
            ' to the chord through the center is used instead. Otherwise the line through the
            ' center and the chord midpoint crosses the arc at its middle.
            If Math.Abs(Math.Abs(arco.StartAngle - arco.EndAngle) - Math.PI) < Constants.AngleTolerance Then
                'Nel caso in cui l'angolo compreso tra le estremità supera i 180° va a prendere il punto
                'di intersezione tra il symmetricline Start-End e l'arco
                Dim vettore3d As Vector3d = segmento.StartPoint.GetVectorTo(segmento.EndPoint).GetPerpendicularVector
                linea = New Line3d(arco.Center, vettore3d)
            Else
                linea = New Line3d(arco.Center, segmento.MidPoint)
            End If

            ' The infinite line can meet the circle twice, so the last point IntersectWith returns
            ' is used as the arc's middle.
            Dim midPoints As Point3d() = arco.IntersectWith(linea)
            Return midPoints(midPoints.Length - 1)
        End If
    End Function

    ''' <summary>
    ''' Move the Entity to the layerName layer
    ''' </summary>
    ''' <param name="databaseIn"></param>
    ''' <param name="layerName"></param>
    ''' <param name="entityId"></param>
    Public Overloads Shared Sub MoveToLayer(ByVal databaseIn As Database, ByVal layerName As String, ByVal entityId As ObjectId)
        ' Comparing a String to Nothing in VB treats Nothing as "", so an empty name also exits
        ' here.
        If databaseIn Is Nothing OrElse layerName = Nothing Then Exit Sub

        Using tr As Transaction = databaseIn.TransactionManager.StartTransaction

            Dim layerTable As LayerTable =
                                   databaseIn.LayerTableId.GetObject(OpenMode.ForRead)

            ' A missing layer is created with default properties rather than failing.
            If Not layerTable.Has(layerName) Then
                layerTable.UpgradeOpen()

                Dim newLayer As New LayerTableRecord() With {.Name = layerName}

                layerTable.Add(newLayer)
                tr.AddNewlyCreatedDBObject(newLayer, True)
            End If

            ' The entity is opened ForRead and upgraded only when its layer actually changes.
            ' Entities already on the layer are left unmodified.
            Dim entity As Entity = entityId.GetObject(OpenMode.ForRead)

            If entity.Layer = layerName Then
                tr.Commit()
                Exit Sub
            End If

            entity.UpgradeOpen()
            entity.Layer = layerName
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Move the Entities to the layerName layer
    ''' </summary>
    ''' <param name="databaseIn"></param>
    ''' <param name="layerName"></param>
    ''' <param name="entitiesIds"></param>
    Public Overloads Shared Sub MoveToLayer(ByVal databaseIn As Database, ByVal layerName As String, ByVal entitiesIds As List(Of ObjectId))
        If databaseIn Is Nothing OrElse layerName = Nothing Then Exit Sub

        Using tr As Transaction = databaseIn.TransactionManager.StartTransaction

            Dim layerTable As LayerTable =
                                   databaseIn.LayerTableId.GetObject(OpenMode.ForRead)

            ' A missing layer is created with default properties rather than failing.
            If Not layerTable.Has(layerName) Then
                layerTable.UpgradeOpen()

                Dim newLayer As New LayerTableRecord() With {.Name = layerName}

                layerTable.Add(newLayer)
                tr.AddNewlyCreatedDBObject(newLayer, True)
            End If

            For Each entityId As ObjectId In entitiesIds
                ' The entity is opened ForRead and upgraded only when its layer actually changes.
                ' Entities already on the layer are left unmodified.
                Dim entity As Entity = entityId.GetObject(OpenMode.ForRead)

                If entity.Layer = layerName Then
                    Continue For
                End If

                entity.UpgradeOpen()
                entity.Layer = layerName
            Next

            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Returns TRUE if str is a number positive
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Public Shared Function IsNumericPositive(ByVal str As String) As Boolean
        ' IsNumeric and CDbl both parse by the current culture. Nothing or non-numeric text gives
        ' False.
        If Not IsNumeric(str) Then Return False

        If CDbl(str) <= 0 Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Returns TRUE if str is a number positive or zero
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Public Shared Function IsNumericPositiveOrZero(ByVal str As String) As Boolean
        If Not IsNumeric(str) Then Return False

        If CDbl(str) < 0 Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Returns TRUE if str is a number negative
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Public Shared Function IsNumericNegative(ByVal str As String) As Boolean
        If Not IsNumeric(str) Then Return False

        If CDbl(str) >= 0 Then Return False

        Return True
    End Function
    ''' <summary>
    ''' Returns TRUE if str's chars are digit
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    Public Shared Function IsOnlyDigits(ByVal str As String) As Boolean
        ' An empty string returns True. Char.IsDigit accepts any Unicode decimal digit, not only 0
        ' to 9.
        For Each c In str
            If Not Char.IsDigit(c) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Draw in RED the textBox if text is not a Number positive
    ''' </summary>
    ''' <param name="textBox"></param>
    Public Shared Sub RedIfNotNumericPositive(ByRef textBox As TextBox)
        ' Zero and non-numeric text both turn red.
        If Not IsNumericPositive(textBox.Text) Then
            textBox.ForeColor = System.Drawing.Color.Red
        Else
            textBox.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    ''' <summary>
    ''' Draw in RED the textBox if text is not a Number positive or zero
    ''' </summary>
    ''' <param name="textBox"></param>
    Public Shared Sub RedIfNotNumericPositiveOrZero(ByRef textBox As TextBox)
        If Not IsNumericPositiveOrZero(textBox.Text) Then
            textBox.ForeColor = System.Drawing.Color.Red
        Else
            textBox.ForeColor = System.Drawing.Color.Black
        End If
    End Sub
    ''' <summary>
    ''' Draw in RED the textBox if text is a Number negative
    ''' </summary>
    ''' <param name="textBox"></param>
    Public Shared Sub RedIfNumericNegative(ByRef textBox As TextBox)
        ' Non-numeric text is shown in black here. Only parsable negative numbers turn red.
        If IsNumericNegative(textBox.Text) Then
            textBox.ForeColor = System.Drawing.Color.Red
        Else
            textBox.ForeColor = System.Drawing.Color.Black
        End If
    End Sub

    ''' <summary>
    ''' returns true if c is a numerical char (digit or dot or back space)
    ''' </summary>
    ''' <param name="c"></param>
    ''' <returns></returns>
    Public Shared Function IsNumericEntryKeyChar(ByVal c As Char) As Boolean
        ' Char.IsNumber is broader than 0 to 9. It also accepts other Unicode number characters,
        ' such as superscripts and vulgar fractions.
        If Char.IsNumber(c) Then Return True

        ' Only "." passes as a separator, whatever the current culture. IsNumeric and CDbl in the
        ' checks above parse by the current culture.
        If Asc(c).Equals(Asc(".")) Then Return True

        ' Backspace is let through so the user can still edit the text.
        If Asc(c).Equals(Asc(vbBack)) Then Return True

        Return False
    End Function
    ''' <summary>
    ''' returns true if c is a numerical char (digit or back space)
    ''' </summary>
    ''' <param name="c"></param>
    ''' <returns></returns>
    Public Shared Function IsNumberEntryKeyChar(ByVal c As Char) As Boolean
        ' Same as IsNumericEntryKeyChar but without the dot, for whole-number entry.
        If CStr(c) = "." Then Return False
        Return IsNumericEntryKeyChar(c)
    End Function

    ''' <summary>
    ''' Erase all object into a BTR
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="BTRName"></param>
    Public Shared Sub ClearBTR(ByVal db As Database, ByVal BTRName As String)
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim blockTable As BlockTable =
                        CType(db.BlockTableId.GetObject(OpenMode.ForRead), BlockTable)

            If blockTable.Has(BTRName) Then
                Dim blockTableRecord As BlockTableRecord =
                    CType(blockTable(BTRName).GetObject(OpenMode.ForWrite), BlockTableRecord)

                ' Every entity in the definition is erased, and the record itself stays. A name
                ' not present does nothing.
                For Each ObjId As ObjectId In blockTableRecord
                    Dim ent As Entity = ObjId.GetObject(OpenMode.ForWrite)
                    ent.Erase()
                Next
            End If

            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Are equals 2 Double at the same Tolerance
    ''' </summary>
    ''' <param name="value1"></param>
    ''' <param name="value2"></param>
    ''' <param name="tolerance"></param>
    ''' <returns></returns>
    Public Shared Function AreEquals(ByVal value1 As Double, ByVal value2 As Double, ByVal tolerance As Double) As Boolean
        ' The bounds are inclusive, so this is |value1 − value2| ≤ tolerance. Example: 1.0 and
        ' 1.05 with tolerance 0.1 give True. A negative tolerance always gives False.
        If value1 - tolerance <= value2 And
            value2 <= value1 + tolerance Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Returns the name of CurrentSpaceId
    ''' </summary>
    ''' <param name="db"></param>
    ''' <returns></returns>
    Public Shared Function CurrentSpaceName(ByVal db As Database) As String
        Using tr As Transaction = db.TransactionManager.StartTransaction
            Dim nameOutput As String

            ' Gives the active space's record name, for example the model space record name when
            ' model space is current.
            Dim btCurrent As BlockTableRecord = CType(db.CurrentSpaceId.GetObject(OpenMode.ForRead), BlockTableRecord)

            nameOutput = btCurrent.Name

            tr.Commit()
            Return nameOutput
        End Using
    End Function

    ''' <summary>
    ''' Try to return the entity Dimension with handle Hand
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="hand"></param>
    ''' <returns></returns>
    Public Shared Function TryGetDimension(ByVal db As Database, ByVal hand As Handle) As Dimension
        Dim ObjId As ObjectId = Nothing
        If db.TryGetObjectId(hand, ObjId) Then
            ' Null is returned for an unknown handle, an erased object, or an entity that is not a
            ' Dimension.
            If (ObjId.IsErased) Then Return Nothing
            ' Opened outside a transaction, so it stays open to be read; the caller closes it with
            ' Dispose.
            Dim ent As DBObject = ObjId.Open(OpenMode.ForRead)
            If TypeOf (ent) Is Dimension Then Return CType(ent, Dimension)
            ent.Dispose()
            Return Nothing
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Cast string value of Handle into an Autodesk.AutoCAD.DatabaseServices.Handle
    ''' </summary>
    ''' <param name="stringHandle"></param>
    ''' <returns></returns>
    Public Shared Function GetHandle(ByVal stringHandle As String) As Handle
        ' The string is read as hexadecimal. Example: "1A" gives handle 26. Non-hex text throws
        ' FormatException, and values beyond Long throw OverflowException.
        Return New Handle(Long.Parse(stringHandle, System.Globalization.NumberStyles.HexNumber))
    End Function

    ''' <summary>
    ''' Returns the width of a text with style @textStyleId
    ''' </summary>
    ''' <param name="textStyleId"></param>
    ''' <param name="textString"></param>
    ''' <param name="heigth"></param>
    ''' <returns></returns>
    Public Shared Function GetTextWidth(ByVal textStyleId As ObjectId, ByVal textString As String, ByVal heigth As Double) As Double
        Dim myDBText As New DBText With {
            .TextStyleId = textStyleId,
            .TextString = textString,
            .Height = heigth
        }
        ' The DBText is never added to a database and is disposed right away. At rotation 0 the X
        ' span of its extents is the text width.
        Dim extents3d As Extents3d = myDBText.GeometricExtents
        myDBText.Dispose()
        Return extents3d.MaxPoint.X - extents3d.MinPoint.X
    End Function

    ''' <summary>
    ''' Return true if contains at least one Rebar/Mark/Call
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="ids"></param>
    ''' <returns></returns>
    Public Shared Function ContainsAutoRebarEntities(ByVal db As Database, ByVal ids As ObjectId()) As Boolean

        Using tr As Transaction = db.TransactionManager.StartTransaction
            For Each selectedObjectId As ObjectId In ids
                Dim entity As Entity = selectedObjectId.GetObject(OpenMode.ForRead)

                'Rebar?
                If TypeOf entity Is Polyline Then
                    ' Only these are checked: polylines with rebar XData, and lines with mark or
                    ' callout XData. An empty array gives False.
                    If Not XdataRebar.ContainsRebarXData(DirectCast(entity, Polyline)) Then Continue For

                    tr.Commit()
                    Return True
                End If

                'Mark?
                If TypeOf entity Is Line Then
                    Dim myline As Line = DirectCast(entity, Line)

                    If XdataMark.ContainsMarkXData(myline) Then
                        tr.Commit()
                        Return True
                    End If

                    If XdataCall.ContainsCalloutData(myline) Then
                        tr.Commit()
                        Return True
                    End If

                    Continue For
                End If
            Next
            tr.Commit()
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Regenerate the ObjectId
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="Id"></param>
    ''' <returns></returns>
    Public Shared Function Regen(ByVal db As Database, ByVal Id As ObjectId) As Boolean
        ' Null, erased or invalid ids return False without opening anything.
        If Not Id.IsNull And Not Id.IsErased And Id.IsValid Then
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim e As Entity = Id.GetObject(OpenMode.ForWrite)
                ' Assigning XData back to itself leaves the data unchanged but marks the entity as
                ' modified. That is what makes its graphics update. The entity must be opened
                ' ForWrite for this.
                e.XData = e.XData
                tr.Commit()
            End Using
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Try to regenerate the ObjectId with Handle
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="handle"></param>
    ''' <returns></returns>
    Public Shared Function TryRegen(ByVal db As Database, ByVal handle As Handle) As Boolean
        Dim myId As ObjectId = Nothing
        ' An unknown handle returns False.
        If db.TryGetObjectId(handle, myId) Then
            Return Utility.Regen(db, myId)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Regenerate the BTR called BTRname
    ''' </summary>
    ''' <param name="db"></param>
    ''' <param name="BTRname"></param>
    ''' <returns></returns>
    Public Shared Function TryRegen(ByVal db As Database, ByVal BTRname As String) As Boolean
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim blockTable As BlockTable = db.BlockTableId.GetObject(OpenMode.ForRead)
            If blockTable.Has(BTRname) Then
                ' The arguments directOnly = True and forceValidity = True return only direct
                ' references. References nested in other blocks are not refreshed.
                Dim objIdColl As ObjectIdCollection =
                            CType(blockTable(BTRname).GetObject(OpenMode.ForRead), BlockTableRecord).GetBlockReferenceIds(True, True)

                'modify each blockreference with new data
                For Each objId As ObjectId In objIdColl
                    Utility.Regen(db, objId)
                Next

                tr.Commit()
                Return True
            End If

            tr.Commit()
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Explode Rebar/Mark/Call from Database
    ''' </summary>
    ''' <param name="dat"></param>
    ''' <param name="objectIds"></param>
    ''' <returns></returns>
    Public Shared Function ExplodeAutoRebarEntities(ByVal dat As Database, ByVal objectIds As ObjectId()) As Boolean
        Dim myObjectIdCollectionRebar As New ObjectIdCollection 'Rebar
        Dim myObjectIdCollectionMark As New ObjectIdCollection 'Mark
        Dim myObjectIdCollectionCall As New ObjectIdCollection 'Call
        Dim myObjectIdCollectionSec As New ObjectIdCollection 'SecBars/SecBar
        Dim myObjectIdCollection As New ObjectIdCollection 'Sum
        Dim myRebarListRebar As New List(Of Rebar) 'Rebar
        Dim myListOfMark As New List(Of Mark) 'Mark
        Dim myListOfMarkCall As New List(Of MarkCall) 'Call
        Dim myListOfSecBar As New List(Of SecBar) 'SecBars/SecBar
        Dim myListOfSecBars As New List(Of SecBars) 'SecBars/SecBar

        Using myTransaction As Transaction = dat.TransactionManager.StartTransaction
            ' All wrapper objects are built from the entities and their XData first. Only then are
            ' the replacements drawn and the originals erased, so every original is read before
            ' anything changes.
            For Each objId As ObjectId In objectIds
                Dim entity As Entity =
                    CType(myTransaction.GetObject(objId, OpenMode.ForRead), Entity)

                If TypeOf (entity) Is Polyline Then
                    Dim myPolyline As Polyline = CType(entity, Polyline)

                    If Not XdataRebar.ContainsRebarXData(myPolyline) Then Continue For

                    myObjectIdCollectionRebar.Add(objId)
                    myRebarListRebar.Add(Rebar.GetRebar(dat, myPolyline))
                ElseIf TypeOf (entity) Is Line Then
                    Dim myline As Line = CType(entity, Line)

                    ' Each line is handled only once. The checks run Mark, then Call, then
                    ' SecBars, and the first match wins.
                    If XdataMark.ContainsMarkXData(myline) Then
                        myObjectIdCollectionMark.Add(objId)
                        myListOfMark.Add(Mark.GetMark(dat, myline))
                    ElseIf XdataCall.ContainsCalloutData(myline) Then
                        myObjectIdCollectionCall.Add(objId)
                        myListOfMarkCall.Add(MarkCall.GetCall(dat, myline))
                    ElseIf XdataSecBars.ContainsSecBarsXData(myline) Then
                        myObjectIdCollectionSec.Add(objId)
                        myListOfSecBars.Add(SecBars.GetSecBars(dat, myline))
                    End If

                ElseIf TypeOf (entity) Is DBPoint Then
                    Dim myPoint As DBPoint = CType(entity, DBPoint)

                    If XdataSecBar.ContainsSecBarXData(myPoint) Then
                        myObjectIdCollectionSec.Add(objId)
                        myListOfSecBar.Add(SecBar.GetSecBar(dat, myPoint))
                    End If
                End If
            Next

            ' Each wrapper is disposed as soon as it has drawn its replacement.
            For Each myRebar As Rebar In myRebarListRebar
                myRebar.DrawMe()
                myRebar.Dispose()
            Next
            For Each myMark As Mark In myListOfMark
                myMark.DrawMe()
                myMark.Dispose()
            Next
            For Each myCall As MarkCall In myListOfMarkCall
                myCall.DrawMe(False)
                myCall.Dispose()
            Next
            For Each mySecBar As SecBar In myListOfSecBar
                mySecBar.DrawMe()
                mySecBar.Dispose()
            Next
            For Each mySecBars As SecBars In myListOfSecBars
                mySecBars.DrawMe()
                mySecBars.Dispose()
            Next

            Dim myObjectIdCollectionToErase As New ObjectIdCollection

            For Each objId As ObjectId In myObjectIdCollectionRebar
                myObjectIdCollectionToErase.Add(objId)
            Next
            For Each objId As ObjectId In myObjectIdCollectionMark
                myObjectIdCollectionToErase.Add(objId)
            Next
            For Each objId As ObjectId In myObjectIdCollectionCall
                myObjectIdCollectionToErase.Add(objId)
            Next
            For Each objId As ObjectId In myObjectIdCollectionSec
                myObjectIdCollectionToErase.Add(objId)
            Next
            For Each objId As ObjectId In myObjectIdCollection
                myObjectIdCollectionToErase.Add(objId)
            Next

            ' EraseEntity starts its transaction inside this one, so the erases become final only
            ' when this transaction commits.
            EraseEntity(dat, myObjectIdCollectionToErase)

            myTransaction.Commit()
        End Using
        Return True
    End Function

    ''' <summary>
    ''' Sets the KeyPressEventHandler for a custom AutoCAD dialog so that
    ''' the OK button is pressed when ENTER is pressed and the form is closed
    ''' when ESC is pressed.
    ''' </summary>
    ''' <param name="formIn"></param>
    ''' <param name="buttonOk"></param>
    ''' <param name="e"></param>
    Public Shared Sub PerformEnterOKEscapeCancel(ByVal formIn As Form, ByVal buttonOk As Button,
                                                 ByVal e As System.Windows.Forms.KeyPressEventArgs)
        'Asc is short for Microsoft.VisualBasic.Asc

        'Emulate the ENTER key by clicking OK when ENTER is pressed.
        If Asc(e.KeyChar).Equals(CInt(System.Windows.Forms.Keys.Enter)) Then
            ' Keys.Enter is 13, the carriage-return code that KeyPress reports for Enter. Setting
            ' Handled stops further processing of the key.
            buttonOk.PerformClick()
            e.Handled = True
        End If

        'Cancel the form when the ESC key is pressed. The ESC key press only
        'closes the dialog when focus is on a control other than a multiline text box.
        If Asc(e.KeyChar).Equals(CInt(System.Windows.Forms.Keys.Escape)) Then
            ' Keys.Escape is 27, the same code KeyPress reports for the Esc character.
            formIn.Close()
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Type of AutoCAD entities that make up AutoRebar draftings
    ''' </summary>
    Public Enum TypeOfAutoRebarObject
        ''' <summary>
        ''' Values are implicit, 0 to 3 in this order, so reordering them changes their numbers.
        ''' </summary>
        Rebar
        Mark
        MarkCall
        None
    End Enum

    ''' <summary>
    ''' Tipologia di armatura trasversale di contenimento
    ''' </summary>
    Public Enum RebarType
        ''' <summary>
        ''' Values are implicit, 0 to 3 in this order, so reordering them changes their numbers.
        ''' </summary>
        Rebar
        Stirrup
        Crosstie
        Chair
    End Enum

    ''' <summary>
    ''' Lato di quotatura dell'armatura
    ''' </summary>
    Public Enum SideAB
        above
        below
    End Enum
    ''' <summary>
    ''' Lato dell'elemento di ancoraggio
    ''' </summary>
    Public Enum SideLR
        Left
        Right
    End Enum
End Class
