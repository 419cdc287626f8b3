' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Colors): ACI colours and colour methods.
Namespace Autodesk.AutoCAD.Colors

    Public Enum ColorMethod
        ByLayer = 192
        ByBlock = 193
        ByAci = 195
        None = 200
    End Enum

    Public NotInheritable Class Color
        Private ReadOnly mIndex As Short

        Private Sub New(index As Short)
            mIndex = index
        End Sub

        ''' <summary>An ACI colour; index 0 is ByBlock and 256 ByLayer, as are the ByBlock and ByLayer methods.</summary>
        Public Shared Function FromColorIndex(colorMethod As ColorMethod, colorIndex As Short) As Color
            If colorMethod = ColorMethod.ByLayer OrElse colorIndex = 256 Then Return New Color(256)
            If colorMethod = ColorMethod.ByBlock OrElse colorIndex = 0 Then Return New Color(0)
            Return New Color(colorIndex)
        End Function
        Public ReadOnly Property ColorIndex As Short
            Get
                Return mIndex
            End Get
        End Property
    End Class

End Namespace
