' Draws a point as the parts of its SecBar, or as a plain point when the working database holds no
' SecBar for it; returning True skips viewport-dependent drawing.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class SecBarDrawableOverrule : Inherits DrawableOverrule

  Public Overrides Function WorldDraw(drawable As Drawable, wd As WorldDraw) As Boolean

    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim ent As DBPoint = drawable

    ' Using disposes the SecBar on every exit path, including the early fallback return.
    Using bar As SecBar = SecBar.GetSecBar(db, ent)

      If bar Is Nothing Then
        Return MyBase.WorldDraw(drawable, wd)
      End If

      For Each part As Entity In bar.DBObjects
        If Not part Is Nothing Then
          part.WorldDraw(wd)
        End If
      Next

    End Using

    Return True

  End Function

End Class
