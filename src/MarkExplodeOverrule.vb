' Exploding a tagged mark line adds nothing to the result set and does not call the base Explode.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Public Class MarkExplodeOverrule
	Inherits TransformOverrule

	Public Overrides Sub Explode(ByVal entity As Entity, ByVal entitySet As DBObjectCollection)
		' Nothing to do
	End Sub
End Class
