' Mark object overrule with no members, so every call falls through to base behaviour.
Imports Autodesk.AutoCAD.DatabaseServices

Public Class MarkOpenOverrule
	Inherits ObjectOverrule
End Class
