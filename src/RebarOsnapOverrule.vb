' Snap overrule for tagged rebar polylines. Both overloads, one without and one with a block
' insertion matrix, forward every argument unchanged to the base. Rebar polylines therefore offer
' exactly the snap points any polyline would.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class RebarOsnapOverrule
	Inherits OsnapOverrule

	''' <summary>
	''' AutoCAD calls this overload when snapping to the polyline on its own. The snap points are
	''' added to snapPoints by the base call.
	''' </summary>
	Public Overrides Sub GetObjectSnapPoints( _
					  ByVal entity As Entity, _
					  ByVal snapMode As ObjectSnapModes, _
					  ByVal gsSelectionMark As IntPtr, _
					  ByVal pickPoint As Point3d, _
					  ByVal lastPoint As Point3d, _
					  ByVal viewTransform As Matrix3d, _
					  ByVal snapPoints As Point3dCollection, _
					  ByVal geometryIds As IntegerCollection)

		Dim db As Database = HostApplicationServices.WorkingDatabase
		Dim rebar As Polyline = CType(entity, Polyline)

		MyBase.GetObjectSnapPoints( _
		  entity, snapMode, gsSelectionMark, pickPoint, _
		  lastPoint, viewTransform, snapPoints, geometryIds _
			  )
	End Sub

	''' <summary>
	''' AutoCAD uses this overload when the polyline lies inside a block reference, with
	''' insertionMat giving that block's transform. The matrix must be passed through so snap points
	''' land in world coordinates.
	''' </summary>
	Public Overrides Sub GetObjectSnapPoints(
					  ByVal entity As Entity,
					  ByVal snapMode As ObjectSnapModes,
					  ByVal gsSelectionMark As IntPtr,
					  ByVal pickPoint As Point3d,
					  ByVal lastPoint As Point3d,
					  ByVal viewTransform As Matrix3d,
					  ByVal snapPoints As Point3dCollection,
					  ByVal geometryIds As IntegerCollection,
					  ByVal insertionMat As Matrix3d
						  )

		Dim db As Database = HostApplicationServices.WorkingDatabase
		Dim rebar As Polyline = CType(entity, Polyline)

		MyBase.GetObjectSnapPoints(
		   entity, snapMode, gsSelectionMark, pickPoint,
		   lastPoint, viewTransform, snapPoints, geometryIds, insertionMat
			)
	End Sub
End Class
