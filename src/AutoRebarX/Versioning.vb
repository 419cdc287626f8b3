Imports SrcVersion = zalranex.AutoRebar.Version

Namespace Global.zalranex.AutoRebarX

    Public NotInheritable Class Versioning

        ''' <summary>
        ''' What this build of AutoRebar is (Version.CurrentRelease and Version.CurrentVersion) and
        ''' which features it allows.
        ''' </summary>
        Public NotInheritable Class VersionX

            Private Const AppNamePrefix As String = "AReb."

            Public NotInheritable Class AutoRebar
                ''' <summary>
                ''' The product name with the release and the kind of version, for example
                ''' "AutoRebar 2.1 (Full)".
                ''' </summary>
                Public Shared ReadOnly Property Label As String
                    Get
                        Return "AutoRebar " & SrcVersion.CurrentRelease & " (" & SrcVersion.CurrentVersion.ToString() & ")"
                    End Get
                End Property
            End Class

            Private Shared ReadOnly Property IsFull As Boolean
                Get
                    Return SrcVersion.CurrentVersion = SrcVersion.AutoRebarVersion.Full
                End Get
            End Property

            ''' <summary>
            ''' True when the object whose xdata carries this registered application name is an
            ''' AutoRebar object ("AReb." names) and this is the Full version.
            ''' </summary>
            Public Shared Function CanEdit(regAppName As String) As Boolean
                Return IsFull AndAlso regAppName IsNot Nothing AndAlso
                    regAppName.StartsWith(AppNamePrefix, StringComparison.OrdinalIgnoreCase)
            End Function

            ''' <summary>
            ''' Bars drawn at a cover from a concrete edge are a feature of the Full version.
            ''' </summary>
            Public Shared ReadOnly Property CanOffset As Boolean
                Get
                    Return IsFull
                End Get
            End Property

        End Class

    End Class

End Namespace
