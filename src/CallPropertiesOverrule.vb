' Replaces the LIST output for a tagged call line with a heading and the line's handle, written to
' the active document's editor. The base listing is not called.
Imports Autodesk.AutoCAD.DatabaseServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class CallPropertiesOverrule
	Inherits PropertiesOverrule

	Public Overrides Sub List(ByVal entity As Entity)
		Dim xCall As New XdataCall()
		xCall.Read(CType(entity, Line))
		' vbCrLf puts the handle on its own line under the heading.
		Dim sCall As String = "               Call " & vbCrLf & _
			  "                   Handle: " & entity.Handle.ToString()
		acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(sCall)

	End Sub

	Public Overrides Function GetClassID(ByVal entity As DBObject) As Guid

	End Function
End Class
