Imports Autodesk.AutoCAD.DatabaseServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class MarkPropertiesOverrule
	Inherits PropertiesOverrule

	Public Overrides Sub List(ByVal entity As Entity)
		Dim xMark As New XdataMark()
		xMark.Read(CType(entity, Line))
		' MarkNumber comes from the mark's xdata. vbCrLf puts the handle on a second
		' line.
		Dim sMark As String = "               MARK " & CStr(xMark.MarkNumber) & vbCrLf & _
			  "                   Handle: " & entity.Handle.ToString()
		acApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(sMark)

	End Sub

	Public Overrides Function GetClassID(ByVal entity As DBObject) As Guid

	End Function
End Class
