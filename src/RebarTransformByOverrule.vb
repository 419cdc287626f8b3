Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class RebarTransformByOverrule
	Inherits TransformOverrule

	Public Overrides Sub TransformBy(ByVal entity As Entity, ByVal transform As Matrix3d)
		' The xdata is read before the base transform so it can be written back onto the same
		' polyline afterwards.
		Dim xRebar As New XdataRebar()
		xRebar.Read(CType(entity, Polyline))

		MyBase.TransformBy(entity, transform)

		' Only write the Handle if it was not erased (which is the case for a "ERASE-UNDO")
		Dim id As ObjectId = entity.Id
		If id.IsErased = False Then xRebar.Write(HostApplicationServices.WorkingDatabase, id)
	End Sub
End Class
