Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The plug-in's resources (My/Resources.resx): the pictures that the settings dialog shows.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("zalranex.AutoRebar.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Bending_dimensions_1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Bending_dimensions_1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Bending_dimensions_2_radius() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Bending_dimensions_2_radius"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
