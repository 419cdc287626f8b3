' Draws a line as every part of every SecBar in its SecBars group, and falls back to normal line
' drawing when no SecBars is found.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class SecBarsDrawableOverrule : Inherits DrawableOverrule

  Public Overrides Function WorldDraw(drawable As Drawable, wd As WorldDraw) As Boolean

    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim ent As Line = drawable

    Using bars As SecBars = SecBars.GetSecBars(db, ent)

      If bars Is Nothing Then
        Return MyBase.WorldDraw(drawable, wd)
      End If

      For Each bar As SecBar In bars.List
        For Each part As Entity In bar.DBObjects
          If Not part Is Nothing Then
            part.WorldDraw(wd)
          End If
        Next
      Next

    End Using

    ' Returning False means AutoCAD also calls ViewportDraw for this entity, unlike the single-bar
    ' overrule, which returns True.
    Return False

  End Function

End Class
