' Shows the options dialog and, on OK, stores and saves the settings, then refreshes the palette
' and the drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports zalranex.AutoRebarX.Commands
Imports zalranex.AutoRebarX.PaletteX

Public Class CommandOptions
   Inherits CommandX

   Public SelectionTabIndex As Integer

   Protected Overrides ReadOnly Property CommandName As String
      Get
         Return "arSettings"
      End Get
   End Property

   Protected Overrides Sub Implementation()

      Using form As New FormOptions

         ' Set before the dialog is shown; on OK it is replaced by the tab the user left open.
         Last.FormOptionsSelectedTabIndex = SelectionTabIndex


         If Application.ShowModalDialog(form) = DialogResult.OK Then
            form.WriteStore()
            Last.FormOptionsSelectedTabIndex = form.TabControl1.SelectedIndex


            ' Unit-dependent defaults are restored after WriteStore and before the file and store
            ' are saved, so the saved settings include them.
            If form.UnitsChanged Then
               zalranex.AutoRebarX.Store.Restore_Default_UnitsDependentItems()
            End If
            Files.WriteOptionsToFile()
            zalranex.AutoRebarX.Store.Save()

            PaletteStarter.Starter?.Refresh()
            Application.DocumentManager.MdiActiveDocument.Editor.Regen()
         End If


      End Using

   End Sub

End Class
