Imports Autodesk.AutoCAD.DatabaseServices
Imports zalranex.AutoRebar

Namespace Global.zalranex.AutoRebarX.Commands

    ''' <summary>
    ''' Which marks a schedule or a bar list is made of: every mark of the drawing, or the ones the
    ''' user selects.
    ''' </summary>
    Public Enum Include
        All
        Selection
    End Enum

    ''' <summary>
    ''' The base of the AutoRebar commands. Run sets the plug-in going the first time any AutoRebar
    ''' command runs in the session, makes the command's layer current while it runs, and calls
    ''' Implementation.
    ''' </summary>
    Public MustInherit Class CommandX

        Private Shared mStarted As Boolean
        Private Shared mEvents As AutoRebarEvents

        ''' <summary>
        ''' The command's name, as the user types it.
        ''' </summary>
        Protected MustOverride ReadOnly Property CommandName As String

        ''' <summary>
        ''' The layer made current while the command runs, so that what it draws without a layer
        ''' of its own lands there. Nothing leaves the current layer alone.
        ''' </summary>
        Protected Overridable ReadOnly Property TargetLayerId As ObjectId?
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' What the command does: its prompts and drawing.
        ''' </summary>
        Protected MustOverride Sub Implementation()

        ''' <summary>
        ''' The previous current layer is restored when Implementation ends, also when it throws.
        ''' </summary>
        Public Sub Run()
            Start()

            Dim layerId As ObjectId? = TargetLayerId
            If layerId.HasValue Then
                Dim db As Database = HostApplicationServices.WorkingDatabase
                Dim previousLayerId As ObjectId = db.Clayer
                db.Clayer = layerId.Value
                Try
                    Implementation()
                Finally
                    db.Clayer = previousLayerId
                End Try
            Else
                Implementation()
            End If
        End Sub

        ''' <summary>
        ''' A diameter as the prompts give it (rebar diameter unit, or bar size number), in model
        ''' units.
        ''' </summary>
        Friend Shared Function DiameterToModelUnits(value As Double) As Double
            If Not Options.Current.Units.UseImperialBarSizes Then
                Return Units.Convert(value, Options.Current.Units.RebarDiameterUnit, Options.Current.Units.ModelUnit)
            End If
            Return Units.Convert(Units.ConvertFromImperialBarSize_mm(value), UnitsValue.Millimeters, Options.Current.Units.ModelUnit)
        End Function

        ''' <summary>
        ''' Sets the plug-in going, once per session: reads the saved settings (the default file is
        ''' made when there is none), registers the overrules and attaches the events that refresh
        ''' linked marks. Initialization does nothing at load, so every AutoRebar command calls this
        ''' first; the ones that are not a CommandX call it themselves. If a step throws, the next
        ''' command tries again.
        ''' </summary>
        Public Shared Sub Start()
            If mStarted Then Return

            Files.ReadOptionsFromFile()
            Store.Load()
            AutoRebarOverrules.RegisterAllOverrules()
            mEvents = New AutoRebarEvents()

            mStarted = True
        End Sub

    End Class

End Namespace
