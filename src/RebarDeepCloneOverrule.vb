' Rebar object overrule with no members, so deep cloning keeps base behaviour.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class RebarDeepCloneOverrule
	Inherits ObjectOverrule
End Class
