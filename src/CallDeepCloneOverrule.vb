' When a tagged call line is copied, the base creates the clone first. The original's xdata then
' supplies a mark handle, and that mark gets the clone's handle added to its linked-handle list,
' so the mark references both calls. If the handle does not resolve or points to an erased object,
' the clone is returned and no mark is touched.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class CallDeepCloneOverrule
	Inherits ObjectOverrule

	Public Overrides Function DeepClone(ByVal dbObject As DBObject, ByVal ownerObject As DBObject, ByVal idMap As IdMapping, ByVal isPrimary As Boolean) As DBObject
		Dim callLine As Line = CType(dbObject, Line)
		Dim clone As Line = CType(MyBase.DeepClone(dbObject, ownerObject, idMap, isPrimary), Line)

		Dim x As New XdataCall()
		' The xdata is read from the source line, because the clone's handle is what gets added.
		x.Read(callLine)
		Dim markHandle As Handle = x.MarkHandle

		' Get the MARK object and add the CLONE as the new reference
		Dim markId As ObjectId
		Dim db As Database = HostApplicationServices.WorkingDatabase
		Dim tr As Transaction = db.TransactionManager.StartTransaction()
		Try
			If db.TryGetObjectId(markHandle, markId) AndAlso (markId.IsErased = False And markId.IsNull = False) Then
				Dim mark As Line = CType(markId.GetObject(OpenMode.ForRead), Line)
				Dim xMark As New XdataMark()
				xMark.Read(mark)
				xMark.LinkedHandles.Add(clone.Handle)
				xMark.Write(db, mark.Id)
			End If
			tr.Commit()
		Finally
			tr?.Dispose()
		End Try

		Return clone
	End Function
End Class
