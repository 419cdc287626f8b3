' Draws a tagged mark line as the entities Mark.GetMark builds for it, and falls back to the plain
' line when no mark can be built. The Using block disposes the Mark after drawing. Returning True
' marks drawing as complete, so no viewport-dependent pass follows.
Imports System
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class MarkDrawableOverrule
	Inherits DrawableOverrule

	Public Overrides Function WorldDraw(ByVal drawable As Drawable, ByVal wd As WorldDraw) As Boolean
		Dim db As Database = HostApplicationServices.WorkingDatabase
		Dim markLine As Line = CType(drawable, Line)

		Using markObj As Mark = Mark.GetMark(db, markLine)
			If markObj Is Nothing Then
				Return MyBase.WorldDraw(drawable, wd)
			End If

			For Each dbObj As Entity In markObj.DBObjects
				dbObj?.WorldDraw(wd)
			Next
		End Using

		Return True
	End Function
End Class
