' When a tagged mark line is copied, the base creates the clone, then the original mark's xdata
' supplies two rebar handles and a dimension handle. Each one that resolves to a live object gets
' the clone's handle appended to its linked-handle list, and its xdata is written back, so linked
' objects reference both the original and the copy. The three lookups are independent: with rebar
' 2 erased, rebar 1 and the dimension are still updated.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class MarkDeepCloneOverrule
	Inherits ObjectOverrule

	Public Overrides Function DeepClone(ByVal dbObject As DBObject, ByVal ownerObject As DBObject, ByVal idMap As IdMapping, ByVal isPrimary As Boolean) As DBObject
		Dim mark As Line = CType(dbObject, Line)
		Dim cloneMark As Line = CType(MyBase.DeepClone(dbObject, ownerObject, idMap, isPrimary), Line)

		Dim x As New XdataMark()
		x.Read(mark)
		Dim rebarHandle1 As Handle = x.RebarHandle1
		Dim rebarHandle2 As Handle = x.RebarHandle2
		Dim dimHandle As Handle = x.DimensionHandle

		' Get the REBAR object and add the CLONE as the new reference
		Dim rebarId1, rebarId2, dimId As ObjectId
		Dim db As Database = HostApplicationServices.WorkingDatabase
		Dim tr As Transaction = db.TransactionManager.StartTransaction()
		Try
			If db.TryGetObjectId(rebarHandle1, rebarId1) AndAlso (rebarId1.IsErased = False And rebarId1.IsNull = False) Then
				Dim rebar1 As Polyline = CType(rebarId1.GetObject(OpenMode.ForRead), Polyline)
				Dim xRebar As New XdataRebar()
				xRebar.Read(rebar1)
				xRebar.LinkedHandles.Add(cloneMark.Handle)
				xRebar.Write(db, rebar1.Id)
			End If
			If db.TryGetObjectId(rebarHandle2, rebarId2) AndAlso (rebarId2.IsErased = False And rebarId2.IsNull = False) Then
				Dim rebar2 As Polyline = CType(rebarId2.GetObject(OpenMode.ForRead), Polyline)
				Dim xRebar As New XdataRebar()
				xRebar.Read(rebar2)
				xRebar.LinkedHandles.Add(cloneMark.Handle)
				xRebar.Write(db, rebar2.Id)
			End If
			If db.TryGetObjectId(dimHandle, dimId) AndAlso (dimId.IsErased = False And dimId.IsNull = False) Then
				Dim dim1 As Dimension = CType(dimId.GetObject(OpenMode.ForRead), Dimension)
				Dim xDim As New XdataDimension()
				xDim.Read(dim1)
				xDim.LinkedHandles.Add(cloneMark.Handle)
				xDim.Write(db, dim1.Id)
			End If
			tr.Commit()
		Finally
			tr?.Dispose()
		End Try

		Return cloneMark
	End Function
End Class
