' Prompts for a bar diameter, three outside dimensions and an insertion point, then builds and
' draws a Chair with the current rebar options. Each prompt sits inside the previous one's OK
' branch, so cancelling any of them ends the command with nothing drawn. The bar's x direction is
' the working database's UCS X axis.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebarX
Imports zalranex.AutoRebarX.Commands

Public Class CommandChair
   Inherits CommandX


   Protected Overrides ReadOnly Property CommandName As String
      Get
         Return "Chair"
      End Get
   End Property

   ''' <summary>
   ''' The layer the base command targets is the chair layer of the working database.
   ''' </summary>
   Protected Overrides ReadOnly Property TargetLayerId As ObjectId?
      Get
         Return Layers.GetId(HostApplicationServices.WorkingDatabase, Layers.Key.chair)
      End Get
   End Property

   Protected Overrides Sub Implementation()
      Dim doc As Document = Application.DocumentManager.MdiActiveDocument
      'set properties for rebars
      Dim modality As Rebar.Modality = Options.Current.Rebar.Modality
      Dim includeLocalDimension As Boolean = Options.Current.Rebar.IncludeLocalDimensions
      Dim isOverruling As Boolean = Options.Current.Rebar.IsOverruling
      Dim hideData As HideData = New HideData(True, Options.Current.LocalDimension.Hide90, True)
      Dim xDirection As Vector3d = HostApplicationServices.WorkingDatabase.Ucsxdir


      Dim diameter_ud As Double
      Dim resDiameter As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Chair)
      If resDiameter.Status = PromptStatus.OK Then
         ' With metric sizes the entered value is a diameter in the rebar diameter unit. With
         ' imperial bar sizes it is a bar size, first turned into millimetres. Both end in model
         ' units.
         If Options.Current.Units.UseImperialBarSizes = False Then
            diameter_ud = Units.Convert(resDiameter.Value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
         Else
            diameter_ud = Units.Convert(Units.ConvertFromImperialBarSize_mm(resDiameter.Value), UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
         End If

         'this holds for the outside dimension
         Dim feetLength_ud As Double
         Dim resFeetLength As PromptDoubleResult = EditorAutoRebar.GetChairDimension_ud(Chair.WhichDimension.FeetLength)
         If resFeetLength.Status = PromptStatus.OK Then
            feetLength_ud = resFeetLength.Value

            Dim bodyHeigth_ud As Double
            Dim resBodyHeigth As PromptDoubleResult = EditorAutoRebar.GetChairDimension_ud(Chair.WhichDimension.BodyHeigth)
            If resBodyHeigth.Status = PromptStatus.OK Then
               bodyHeigth_ud = resBodyHeigth.Value

               Dim bodyWidth_ud As Double
               Dim resBodyWidth As PromptDoubleResult = EditorAutoRebar.GetChairDimension_ud(Chair.WhichDimension.BodyWidth)
               If resBodyWidth.Status = PromptStatus.OK Then
                  bodyWidth_ud = resBodyWidth.Value

                  Dim insertionPoint As Point3d
                  Dim resInsertionPoint As PromptPointResult = EditorAutoRebar.GetVertice1()
                  If resInsertionPoint.Status = PromptStatus.OK Then
                     ' The picked point is turned into world coordinates before it reaches the
                     ' chair.
                     insertionPoint = resInsertionPoint.Value.ToGlobal(doc)

                     ' If a derived length comes out non-positive, the chair is invalid and DrawMe
                     ' draws nothing, with no message to the user.
                     Dim myChair As New Chair(doc.Database, diameter_ud, feetLength_ud, bodyHeigth_ud, bodyWidth_ud, insertionPoint, xDirection, isOverruling, modality, Options.Current.Scale, hideData, Options.Current.Rebar.IncludeLocalDimensions)

                     myChair.DrawMe()
                  End If
               End If
            End If
         End If
      End If
   End Sub

End Class
