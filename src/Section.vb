' Common shape of a bar piece: start and end points, tangent at each end and length, each supplied
' by the straight or curved piece's own geometry.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices

Public MustInherit Class Section
    Public MustOverride ReadOnly Property PointInitial As Point3d
    Public MustOverride ReadOnly Property PointFinal As Point3d
    Public MustOverride ReadOnly Property TangenteInitial As Vector3d
    Public MustOverride ReadOnly Property TangenteFinal As Vector3d
    Public MustOverride ReadOnly Property Lunghezza As Double
End Class
