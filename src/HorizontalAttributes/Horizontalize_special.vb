' Keeps only tagged attribute references horizontal. The tag is XData under one registered app
' name. KeepStraightSelective prompts for a block reference, registers the name, and tags each of
' the block's attributes. It then calls ActivateOverrule, which registers the overrule once and
' sets its XData filter so the overrule acts only on tagged attributes. DontKeepStraight strips
' the tag from a chosen block's attributes, which leaves the overrule in place but no longer
' acting on them. The app name must exist in the RegAppTable before XData uses it, so AddRegAppId
' runs before every write.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

Namespace HorizontalAttributes
Public Class CommandsSelective

    ''' <summary>
    ''' The same name is both the registered app and the overrule's filter, so changing it leaves
    ''' attributes tagged under the old name unaffected.
    ''' </summary>
    Const mXdataName As String = "ADSK_ATTRIBUTE_ZERO_OVERRULE"
    ''' <summary>
    ''' This is held per instance of the command class, unlike the shared field in Commands.
    ''' </summary>
    Private myOverruleSelective As KeepStraightOverruleSelective

    <CommandMethod("KeepStraightSelective")>
    Public Sub ImplementOverrule()

        ' Go through all the attribute references and 
        ' add the overrule XDATA

        Dim myEditor As Editor
        Dim myDatabase As Database
        Dim myDocument As Document
        Dim myReference As AttributeReference
        Dim myCol As AttributeCollection
        Dim myBlock As BlockReference
        Dim myObjId As ObjectId

        myDocument = DocumentManager.MdiActiveDocument
        myEditor = myDocument.Editor

        'PromptEntityOptions to choose a block reference
        Dim entOps As New PromptEntityOptions(vbLf & "Select a block reference:")
        'Restrict input to block references
        entOps.SetRejectMessage(vbLf & "Must be block reference...")
        ' True requests an exact class match.
        entOps.AddAllowedClass(GetType(BlockReference), True)
        Dim entRes As PromptEntityResult = myEditor.GetEntity(entOps)
        'Return if the user cancelled or something else went wrong

        If entRes.Status <> PromptStatus.OK Then
            ' A cancelled prompt leaves the drawing unchanged, with no app name registered and no
            ' overrule activated.
            Return
        End If

        myDatabase = myDocument.Database

        ' This runs in its own transaction, committed before the main one, so the name exists when
        ' XData is assigned.
        AddRegAppId(myDatabase)

        Using myTrans As Transaction = myDatabase.TransactionManager.StartTransaction()
            ' The block is only read; each attribute is a separate object opened for write.
            myBlock = CType(myTrans.GetObject(entRes.ObjectId, OpenMode.ForRead), BlockReference)
            myCol = myBlock.AttributeCollection

            ' A block without attributes skips the loop, but the transaction still commits and the
            ' overrule is still activated.
            For Each myObjId In myCol
                myReference = CType(myTrans.GetObject(myObjId, OpenMode.ForWrite), AttributeReference)
                ' Attach some dummy XData
                Using myResBuf As New ResultBuffer( _
                            New TypedValue(DxfCode.ExtendedDataRegAppName, mXdataName), _
                            New TypedValue(DxfCode.ExtendedDataAsciiString, "Dummy text"))
                    ' Assigning replaces only this app's XData on the attribute, so tagging an
                    ' attribute twice leaves it as it was.
                    myReference.XData = myResBuf
                End Using
            Next
            ' Without Commit, disposing the transaction would abort it and discard the tags.
            myTrans.Commit()
        End Using

        ' This is called directly here, and the same method is also exposed as its own command.
        ActivateOverrule()

    End Sub

    <CommandMethod("DontKeepStraight")>
    Public Shared Sub RemoveXdata()

        Dim myEditor As Editor
        Dim myDatabase As Database
        Dim myDocument As Document
        Dim myReference As AttributeReference
        Dim myCol As AttributeCollection
        Dim myBlock As BlockReference
        Dim myObjId As ObjectId

        myDocument = DocumentManager.MdiActiveDocument
        myEditor = myDocument.Editor

        'PromptEntityOptions to choose a block reference
        Dim entOps As New PromptEntityOptions(vbLf & "Select a block reference:")
        'Restrict input to block references
        entOps.SetRejectMessage(vbLf & "Must be block reference...")
        entOps.AddAllowedClass(GetType(BlockReference), True)
        Dim entRes As PromptEntityResult = myEditor.GetEntity(entOps)
        'Return if the user cancelled or something else went wrong
        If entRes.Status <> PromptStatus.OK Then
            Return
        End If

        myDatabase = myDocument.Database
        ' The name must be registered even here, because a buffer that names the app refers to it.
        AddRegAppId(myDatabase)

        Using myTrans As Transaction = myDatabase.TransactionManager.StartTransaction()
            myBlock = CType(myTrans.GetObject(entRes.ObjectId, OpenMode.ForRead), BlockReference)
            myCol = myBlock.AttributeCollection

            For Each myObjId In myCol
                myReference = CType(myTrans.GetObject(myObjId, OpenMode.ForWrite), AttributeReference)
                ' XData with the application name only removes the overrule XData
                Using myResBuf As New ResultBuffer( _
                            New TypedValue(DxfCode.ExtendedDataRegAppName, mXdataName))
                    ' Every attribute in the block gets this buffer; attributes that were never
                    ' tagged simply keep no XData for this app.
                    myReference.XData = myResBuf
                End Using
            Next
            myTrans.Commit()
        End Using
    End Sub

    Private Shared Sub AddRegAppId(ByVal targetDatabase As Database)
        Dim myRegAppTable As RegAppTable
        Dim myRegAppTableRecord As RegAppTableRecord

        Using myTrans As Transaction = targetDatabase.TransactionManager.StartTransaction()
            myRegAppTable = CType(myTrans.GetObject(targetDatabase.RegAppTableId, OpenMode.ForRead), RegAppTable)
            ' The Has check makes registration idempotent, and UpgradeOpen is needed only when a
            ' record is added.
            If (myRegAppTable.Has(mXdataName) = False) Then
                myRegAppTableRecord = New RegAppTableRecord()
                myRegAppTable.UpgradeOpen()
                myRegAppTableRecord.Name = mXdataName
                myRegAppTable.Add(myRegAppTableRecord)
                ' Handing the new record to the transaction makes Commit save it.
                myTrans.AddNewlyCreatedDBObject(myRegAppTableRecord, True)
            End If
            ' Commit runs even when nothing was added, ending the read-only transaction normally.
            myTrans.Commit()
        End Using
    End Sub

    <CommandMethod("ActivateOverrule")>
    Public Sub ActivateOverrule()

        If (myOverruleSelective Is Nothing) Then
            myOverruleSelective = New KeepStraightOverruleSelective
            Overrule.AddOverrule(RXObject.GetClass(GetType(AttributeReference)),
                                myOverruleSelective, False)
        End If

        ' The filter is set on every call, so calling again just reapplies the same name.
        myOverruleSelective.SetXDataFilter(mXdataName)
        ' Overruling is a global switch shared with KeepStraight and DimensionLineOnOff, which
        ' toggles it.
        Overrule.Overruling = True
    End Sub

End Class

Public Class KeepStraightOverruleSelective
    Inherits TransformOverrule

    Public Overrides Sub TransformBy(ByVal entity As Entity,
                                     ByVal transform As Matrix3d)
        MyBase.TransformBy(entity, transform)
        ' This is the same reset as in the unfiltered overrule, reached only for attributes that
        ' pass the XData filter.
        CType(entity, AttributeReference).Rotation = 0
    End Sub

End Class
End Namespace
