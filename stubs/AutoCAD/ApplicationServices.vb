' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.ApplicationServices): the application, its documents and their events.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.ApplicationServices

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)
    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs
        Friend Sub New(document As Document)
            Me.Document = document
        End Sub
        Public ReadOnly Property Document As Document
    End Class

    Public Class CommandEventArgs
        Inherits EventArgs
    End Class

    Public NotInheritable Class Application
        Private Shared ReadOnly Documents As New DocumentCollection()
        Private Shared ReadOnly SystemVariables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"ONLINEUSERID", ""}}

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Documents
            End Get
        End Property

        Public Shared Function ShowModalDialog(formToShow As System.Windows.Forms.Form) As System.Windows.Forms.DialogResult
            Return formToShow.ShowDialog()
        End Function

        Public Shared Sub ShowModelessDialog(formToShow As System.Windows.Forms.Form)
            formToShow.Show()
        End Sub

        ''' <summary>
        ''' Writes the message through Editor.Say instead of showing it in a modal message box, as
        ''' AutoCAD does.
        ''' </summary>
        Public Shared Sub ShowAlertDialog(message As String)
            EditorInput.Editor.Say(message)
        End Sub

        Public Shared Function TryGetSystemVariable(name As String) As Object
            Dim value As Object = Nothing
            SystemVariables.TryGetValue(name, value)
            Return value
        End Function
    End Class

    ''' <summary>The open documents: one drawing, made at first use.</summary>
    Public NotInheritable Class DocumentCollection
        Inherits DisposableWrapper
        Private mActive As Document

        Friend Sub New()
        End Sub

        Public ReadOnly Property MdiActiveDocument As Document
            Get
                If mActive Is Nothing Then
                    Dim db As New Database(True, False)
                    HostApplicationServices.WorkingDatabase = db
                    mActive = New Document(db)
                End If
                Return mActive
            End Get
        End Property

        ''' <summary>
        ''' Nothing in this stub raises DocumentCreated, whereas AutoCAD raises it when a document
        ''' is created or opened.
        ''' </summary>
        Public Event DocumentCreated As DocumentCollectionEventHandler
    End Class

    Public Class Document
        Inherits DisposableWrapper

        Friend Sub New(database As Database)
            Me.Database = database
            Editor = New EditorInput.Editor(Me)
        End Sub

        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As EditorInput.Editor
        ''' <summary>
        ''' A fixed name, whereas AutoCAD gives the drawing's own name or file path.
        ''' </summary>
        Public ReadOnly Property Name As String = "Drawing1.dwg"

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return CType(Database.TransactionManager, TransactionManager)
            End Get
        End Property

        ''' <summary>
        ''' Returns a lock that locks nothing, whereas AutoCAD locks the document until the lock is
        ''' disposed.
        ''' </summary>
        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function

        ''' <summary>Queues the string's parts (split at spaces and line breaks) on Editor.Sent, to be read as input.</summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            For Each part In command.Split(New Char() {" "c, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                EditorInput.Editor.Sent.Enqueue(part)
            Next
        End Sub

        Public Event CommandEnded As CommandEventHandler

        ''' <summary>Stand-in hook: raises CommandEnded after a command, then clears the pickfirst set and ends an open output line.</summary>
        Public Sub RaiseCommandEnded()
            Try
                RaiseEvent CommandEnded(Me, New CommandEventArgs())
            Finally
                Editor.SetImpliedSelection(New ObjectId() {})
                EditorInput.Editor.EndLine()
            End Try
        End Sub
    End Class

    Public NotInheritable Class DocumentLock
        Inherits DisposableWrapper
        Friend Sub New()
        End Sub
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return Global.Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager
            End Get
        End Property
    End Class

End Namespace
