' Overrides explode with a body that adds nothing to the output collection and skips the base
' call.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices.Core

Public Class SecBarsExplodeOverrule : Inherits TransformOverrule

  Public Overrides Sub Explode(ByVal entity As Entity, ByVal entitySet As DBObjectCollection)

  End Sub

End Class
