' Draws a polyline as the rebar built from it: the rebar's polyline, then its local dimension
' texts when they are included and valid, then the objects of both special ends.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Public Class RebarDrawableOverrule
    Inherits DrawableOverrule
    Public Overrides Function WorldDraw(drawable As Drawable, wd As WorldDraw) As Boolean
        Dim db As Database = HostApplicationServices.WorkingDatabase
        ' Any drawable that is not a Polyline makes this cast throw.
        Dim pline As Autodesk.AutoCAD.DatabaseServices.Polyline = CType(drawable, Autodesk.AutoCAD.DatabaseServices.Polyline)
        Using rebar As Rebar = Rebar.GetRebar(db, pline)
            rebar.Polyline.WorldDraw(wd)
            If rebar.IncludeLocalDimensions And rebar.LocalDimensionList.IsValid Then
                For Each dbt As DBText In rebar.LocalDimensionList.DBObjectCollection
                    If rebar.LocalDimensionList.IsValid AndAlso Not dbt Is Nothing Then
                        dbt.WorldDraw(wd)
                    End If
                Next
            End If
            For Each dbo As DBObject In rebar.SpecialEnd1.DBObjectCollection
                dbo.WorldDraw(wd)
            Next
            For Each dbo As DBObject In rebar.SpecialEnd2.DBObjectCollection
                dbo.WorldDraw(wd)
            Next
        End Using
        ' Returning True reports the drawing as complete, so no viewport-specific draw follows.
        Return True
    End Function

End Class
