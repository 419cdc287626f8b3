' Registers one transform overrule on attribute references so that every attribute is kept
' horizontal, however its block is rotated. The KeepStraight command creates the shared overrule
' on its first call and registers it. It then turns on global overruling.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application

' ----------------------------------------------------------------------------------
' Attribute texts should be displayed horizontally no matter how the block is rotated
' ----------------------------------------------------------------------------------

Namespace HorizontalAttributes
Public Class Commands

    Private Shared myOverrule As KeepStraightOverrule

    <CommandMethod("KeepStraight")>
    Public Shared Sub ImplementOverrule()

        ' The shared field keeps repeated runs of the command from registering a second overrule.
        If (myOverrule Is Nothing) Then
            myOverrule = New KeepStraightOverrule
            Overrule.AddOverrule(RXObject.GetClass(GetType(AttributeReference)), myOverrule, False)
        End If

        Overrule.Overruling = True
    End Sub

End Class

Public Class KeepStraightOverrule
    Inherits TransformOverrule

    Public Overrides Sub TransformBy(ByVal entity As Entity, _
                                     ByVal transform As Matrix3d)
        MyBase.TransformBy(entity, transform)
        ' The base transform has already applied the full matrix, including its rotation, so
        ' zeroing the rotation afterwards keeps the text horizontal.
        CType(entity, AttributeReference).Rotation = 0
    End Sub

End Class
End Namespace
