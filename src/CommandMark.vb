Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

Public Class CommandMark

   Friend Shared Sub Palette_Button_Mark_click(sender As Object, e As EventArgs)
      Dim doc As Document = Application.DocumentManager.MdiActiveDocument
      ' Focus moves to the drawing so the queued command runs there. The trailing space acts as
      ' Enter.
      Autodesk.AutoCAD.Internal.Utils.SetFocusToDwgView()
      doc.SendStringToExecute("MARK ", True, False, True)
   End Sub

   Private Enum DaFare
      startPoint = 0
      secondRebar = 1
      endPoint = 2
   End Enum
End Class
