Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' The doubleLine command registers the overrule on Line once, then flips the global
''' Overrule.Overruling switch. That switch affects every registered overrule.
''' </summary>
Public Class myCustomOverrule
    Private Shared mDoubleLineOverrule As myDoubleLineOverrule

    <CommandMethod("doubleLine")>
    Public Sub doubleline()
        ' The shared field keeps one instance, so running the command again does not add a second
        ' overrule.
        If mDoubleLineOverrule Is Nothing Then

            mDoubleLineOverrule = New myDoubleLineOverrule

            'Add the overrule to the Line class
            Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mDoubleLineOverrule, True)
        End If

        'Toggle overruling
        Overrule.Overruling = Not (Overrule.Overruling)
        ' A regen redraws the drawing so the new overrule state shows at once.
        Application.DocumentManager.MdiActiveDocument.Editor.Regen()
    End Sub
End Class

''' <summary>
''' Draws each Line as a circle whose diameter is the line. For example, the line from (0,0) to
''' (4,0) draws as a circle centered at (2,0) with radius 2.
''' </summary>
Public Class myDrawableOverrule
    Inherits DrawableOverrule

    Public Overrides Function WorldDraw(drawable As Drawable, wd As WorldDraw) As Boolean
        ' The cast holds because this overrule is registered only for the Line class.
        Dim lineToDrawAsCircle As Line = drawable
        Using circleInsteadOfLine As New Circle(lineToDrawAsCircle.StartPoint + 0.5 * lineToDrawAsCircle.Delta,
                                              lineToDrawAsCircle.Normal, 0.5 * lineToDrawAsCircle.Length)
            ' The temporary Circle is never added to the database. It is drawn through the base
            ' WorldDraw and then disposed by the Using block.
            Return MyBase.WorldDraw(circleInsteadOfLine, wd)
        End Using
    End Function
End Class

Public Class myDrawableOverruleCommand
    Private Shared mDrawableOverrule As myDrawableOverrule
    <CommandMethod("lineToCircleOverrule")>
    Public Sub LineToCircleOverrule()

        If mDrawableOverrule Is Nothing Then
            mDrawableOverrule = New myDrawableOverrule
            Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), mDrawableOverrule, True)
        End If

        ' Flips the same global switch as doubleLine, so each command also turns the other's
        ' overrule on or off.
        Overrule.Overruling = Not (Overrule.Overruling)
        Application.DocumentManager.MdiActiveDocument.Editor.Regen()

    End Sub
End Class

Public Class MyFirstOverruleClass
    Private Shared myLineOverrule As MyLineTransformOverrule

    <CommandMethod("myLineOverruleOn")>
    Public Sub myLineOverruleOn()
        If myLineOverrule Is Nothing Then
            myLineOverrule = New MyLineTransformOverrule
            ' Passing False for the last argument places this overrule ahead of overrules already
            ' registered for Line.
            Overrule.AddOverrule(RXObject.GetClass(GetType(Line)), myLineOverrule, False)
        End If
        ' Turns overruling on rather than flipping it, so repeated runs leave it on.
        Overrule.Overruling = True
    End Sub
End Class

Public Class MyLineTransformOverrule
    Inherits TransformOverrule

    ''' <summary>
    ''' The base transform runs first, then the line's color index is set to 1 (red). Any move,
    ''' rotate or scale therefore leaves the line red.
    ''' </summary>
    Public Overrides Sub TransformBy(ByVal entity As Entity,
                                     ByVal transform As Matrix3d)
        MyBase.TransformBy(entity, transform)
        CType(entity, Line).ColorIndex = 1
    End Sub
End Class
