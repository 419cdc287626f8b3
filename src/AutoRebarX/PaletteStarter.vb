Imports Autodesk.AutoCAD.Windows

Namespace Global.zalranex.AutoRebarX.PaletteX

    ''' <summary>
    ''' Owns the AutoRebar palette: the window that holds the diameter or bar size and the special
    ''' ends new bars take while it is shown.
    ''' </summary>
    Public Class PaletteStarter

        Private Shared mStarter As PaletteStarter

        ''' <summary>
        ''' The palette of the session: Nothing until the palette has been made.
        ''' </summary>
        Public Shared ReadOnly Property Starter As PaletteStarter
            Get
                Return mStarter
            End Get
        End Property

        Private ReadOnly mPaletteSet As PaletteSet

        ''' <summary>
        ''' The palette's window. The bar commands take the diameter from the palette while it is
        ''' visible, and ask for it otherwise.
        ''' </summary>
        Public ReadOnly Property PaletteSet As PaletteSet
            Get
                Return mPaletteSet
            End Get
        End Property

        ''' <summary>
        ''' Redraws the palette, so that it shows the settings as they are now (after the settings
        ''' dialog changed them).
        ''' </summary>
        Public Sub Refresh()
            mPaletteSet.Refresh()
        End Sub

    End Class

End Namespace
