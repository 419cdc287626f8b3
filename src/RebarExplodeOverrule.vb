' Exploding a tagged rebar polyline adds nothing to the result set and skips the base Explode.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class RebarExplodeOverrule
	Inherits TransformOverrule

	Public Overrides Sub Explode(ByVal entity As Entity, ByVal entitySet As DBObjectCollection)
		' Nothing to do
	End Sub
End Class
