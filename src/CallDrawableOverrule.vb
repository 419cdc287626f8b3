' Draws a tagged call line as the entities MarkCall.GetCall builds for it, not as the line itself.
' When no call can be built, the line is drawn normally. Returning True tells AutoCAD drawing is
' complete, so no ViewportDraw follows.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Geometry

Public Class CallDrawableOverrule
	Inherits DrawableOverrule

	Public Overrides Function WorldDraw(ByVal drawable As Drawable, ByVal wd As WorldDraw) As Boolean
		Dim db As Database = HostApplicationServices.WorkingDatabase
		Dim callLine As Line = CType(drawable, Line)

		Using [call] As MarkCall = MarkCall.GetCall(db, callLine)
			If [call] Is Nothing Then
				Return MyBase.WorldDraw(drawable, wd)
			End If

			For Each dbObj As Entity In [call].DBObjects
				dbObj?.WorldDraw(wd)
			Next
		End Using

		Return True
	End Function
End Class
