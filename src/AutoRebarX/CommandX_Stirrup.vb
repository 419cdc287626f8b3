Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' The Stirrup command: a closed stirrup with both hooks at the first corner picked. It asks
    ''' for the diameter and two opposite corners of the stirrup's outline; offStirrup
    ''' (CommandX_StirrupX) asks for the cover and the concrete's corners instead. A stirrup too
    ''' small for its bends is refused and nothing is drawn.
    ''' </summary>
    Public Class CommandX_Stirrup
        Inherits CommandX

        Protected Overrides ReadOnly Property CommandName As String
            Get
                Return "Stirrup"
            End Get
        End Property

        ''' <summary>
        ''' True when the corners are the concrete's and the stirrup lies at the cover inside them.
        ''' </summary>
        Protected Overridable ReadOnly Property IsOffset As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overrides Sub Implementation()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim ed As Editor = doc.Editor

            Dim resDiameter As PromptDoubleResult = EditorAutoRebar.GetDiameter_rebarUnitOrSize(Utility.RebarType.Stirrup)
            If resDiameter.Status <> PromptStatus.OK Then Return
            Dim diameter_ud As Double = DiameterToModelUnits(resDiameter.Value)

            ' Without the cover the corners picked are the stirrup's outer faces.
            Dim cover_ud As Double = 0
            If IsOffset Then
                Dim resCover As PromptDoubleResult = EditorAutoRebar.GetConcreteCover_rebarUnits()
                If resCover.Status <> PromptStatus.OK Then Return
                cover_ud = Units.Convert(resCover.Value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
            End If

            Dim msg As String = If(IsOffset, "Specify first corner of concrete", "Specify first corner of stirrup")
            Dim resCorner1 As PromptPointResult = EditorAutoRebar.GetConcreteCorner1(New PromptPointOptions(vbCrLf & msg))
            If resCorner1.Status <> PromptStatus.OK Then Return
            Dim resCorner2 As PromptPointResult = EditorAutoRebar.GetConcreteCorner2(resCorner1.Value)
            If resCorner2.Status <> PromptStatus.OK Then Return

            ' The hooks go to the first corner: left or right, top or bottom of the second one,
            ' in the UCS.
            Dim hookPosition As Stirrup.HookPosition
            Dim isLeft As Boolean = resCorner1.Value.X <= resCorner2.Value.X
            If resCorner1.Value.Y >= resCorner2.Value.Y Then
                hookPosition = If(isLeft, Stirrup.HookPosition.TopLeft, Stirrup.HookPosition.TopRight)
            Else
                hookPosition = If(isLeft, Stirrup.HookPosition.BottomLeft, Stirrup.HookPosition.BottomRight)
            End If

            Dim hideData As New HideData(Options.Current.LocalDimension.Hide45, Options.Current.LocalDimension.Hide90, Options.Current.LocalDimension.Hide135)
            Dim myStirrup As New Stirrup(doc.Database, diameter_ud, cover_ud, resCorner1.Value.ToGlobal(doc), resCorner2.Value.ToGlobal(doc),
                                         Rebar.DefaultDirection, Options.Current.Rebar.IsOverruling, Options.Current.Rebar.Modality,
                                         Options.Current.Scale, hideData, hookPosition, Options.Current.Rebar.HookLength_ud(diameter_ud))

            If Not myStirrup.IsValid Then
                ed.WriteMessage(vbLf & "The stirrup is too small for its bends: nothing drawn.")
                Return
            End If

            myStirrup.DrawMe()

            ' The bar's xdata is written by DrawMe; the stirrup's name and the offset of its axis
            ' from the concrete (0 when the corners are the stirrup's) are added to it.
            If myStirrup.IsOverruling Then
                Dim id As ObjectId = myStirrup.Rebar.PolylineObjectId
                Dim xd As New Xdata.XdataStirrupX
                Using t As Transaction = doc.Database.TransactionManager.StartTransaction()
                    xd.Read(t.GetObject(id, OpenMode.ForRead))
                    t.Commit()
                End Using
                xd.Offset_ud = If(IsOffset, Tools.GetOffset_u(cover_ud, diameter_ud), 0)
                xd.Write(id)
            End If
        End Sub

    End Class

End Namespace
