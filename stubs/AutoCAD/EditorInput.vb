' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.EditorInput): command-line prompts answered from queued or typed input.
Imports System.Globalization
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        None = 5000
        OK = 5100
        [Error] = -5001
        Cancel = -5002
        Keyword = -5005
    End Enum

    Public Class KeywordCollection
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of String)

        Public Sub Add(globalName As String)
            Items.Add(globalName)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function

        ''' <summary>The keyword an answer names (whole word, its capitals, or a unique prefix; any case), or Nothing.</summary>
        Friend Function Match(answer As String) As String
            Dim a = answer.TrimStart("_"c)
            If a = "" Then Return Nothing
            Dim same = Items.FirstOrDefault(Function(k) String.Equals(k, a, StringComparison.OrdinalIgnoreCase))
            If same IsNot Nothing Then Return same
            Dim caps = Items.FirstOrDefault(Function(k) String.Equals(New String(k.Where(Function(ch) Char.IsUpper(ch)).ToArray()), a, StringComparison.OrdinalIgnoreCase))
            If caps IsNot Nothing Then Return caps
            Dim prefixed = Items.Where(Function(k) k.StartsWith(a, StringComparison.OrdinalIgnoreCase)).ToList()
            Return If(prefixed.Count = 1, prefixed(0), Nothing)
        End Function
    End Class

    Public MustInherit Class PromptOptions
        Protected Sub New(message As String)
            Me.Message = message
        End Sub
        Public Property Message As String
        Public ReadOnly Property Keywords As New KeywordCollection()
    End Class

    Public MustInherit Class PromptEditorOptions
        Inherits PromptOptions
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public MustInherit Class PromptCornerOptionsBase
        Inherits PromptEditorOptions
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property BasePoint As Point3d
        Public Property UseBasePoint As Boolean
        Public Property UseDashedLine As Boolean
    End Class

    Public Class PromptPointOptions
        Inherits PromptCornerOptionsBase
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class PromptCornerOptions
        Inherits PromptCornerOptionsBase
        Public Sub New(message As String, basePoint As Point3d)
            MyBase.New(message)
            Me.BasePoint = basePoint
            UseBasePoint = True
        End Sub
    End Class

    Public MustInherit Class PromptNumericalOptions
        Inherits PromptEditorOptions
        Protected Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowZero As Boolean = True
        Public Property AllowNegative As Boolean = True
        Friend HasDefault As Boolean
    End Class

    Public Class PromptDoubleOptions
        Inherits PromptNumericalOptions
        Private mDefault As Double
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property DefaultValue As Double
            Get
                Return mDefault
            End Get
            Set(value As Double)
                mDefault = value
                HasDefault = True
            End Set
        End Property
    End Class

    Public Class PromptIntegerOptions
        Inherits PromptNumericalOptions
        Private mDefault As Integer
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property DefaultValue As Integer
            Get
                Return mDefault
            End Get
            Set(value As Integer)
                mDefault = value
                HasDefault = True
            End Set
        End Property
    End Class

    Public Class PromptKeywordOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
    End Class

    Public Class PromptStringOptions
        Inherits PromptEditorOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowSpaces As Boolean
        Public Property DefaultValue As String = ""
        Public Property UseDefaultValue As Boolean
    End Class

    Public Class PromptEntityOptions
        Inherits PromptEditorOptions
        Friend ReadOnly Allowed As New List(Of KeyValuePair(Of Type, Boolean))
        Friend RejectMessage As String = ""
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property AllowNone As Boolean
        Public Property AllowObjectOnLockedLayer As Boolean = True

        Public Sub SetRejectMessage(message As String)
            RejectMessage = message
        End Sub

        ''' <summary>
        ''' This stub accepts AddAllowedClass even when SetRejectMessage has not been called first,
        ''' unlike AutoCAD, which throws in that case.
        ''' </summary>
        Public Sub AddAllowedClass(type As Type, exactMatch As Boolean)
            Allowed.Add(New KeyValuePair(Of Type, Boolean)(type, exactMatch))
        End Sub
    End Class

    Public Class PromptSelectionOptions
        Inherits PromptOptions
        Public Sub New()
            MyBase.New("")
        End Sub
        Public Property MessageForAdding As String
    End Class

    Public Class PromptSaveFileOptions
        Inherits PromptOptions
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
        Public Property DeriveInitialFilenameFromDrawingName As Boolean
        Public Property Filter As String
        Public Property InitialDirectory As String
        Public Property InitialFileName As String
    End Class

    Public Class PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String)
            Me.Status = status
            Me.StringResult = If(stringResult, "")
        End Sub
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
    End Class

    Public NotInheritable Class PromptPointResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Point3d)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Point3d
    End Class

    Public NotInheritable Class PromptDoubleResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Double)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Double
    End Class

    Public NotInheritable Class PromptIntegerResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, value As Integer)
            MyBase.New(status, stringResult)
            Me.Value = value
        End Sub
        Public ReadOnly Property Value As Integer
    End Class

    Public NotInheritable Class PromptEntityResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String, objectId As ObjectId, pickedPoint As Point3d)
            MyBase.New(status, stringResult)
            Me.ObjectId = objectId
            Me.PickedPoint = pickedPoint
        End Sub
        Public ReadOnly Property ObjectId As ObjectId
        Public ReadOnly Property PickedPoint As Point3d
    End Class

    Public NotInheritable Class PromptFileNameResult
        Inherits PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String)
            MyBase.New(status, stringResult)
        End Sub
    End Class

    Public NotInheritable Class PromptSelectionResult
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
    End Class

    Public NotInheritable Class SelectedObject
        Friend Sub New(objectId As ObjectId)
            Me.ObjectId = objectId
        End Sub
        Public ReadOnly Property ObjectId As ObjectId
    End Class

    Public Class SelectionSet
        Implements IEnumerable
        Private ReadOnly mIds As ObjectId()

        Friend Sub New(ids As ObjectId())
            mIds = ids
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return mIds.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return New SelectedObject(mIds(index))
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return CType(mIds.Clone(), ObjectId())
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mIds.Select(Function(id) New SelectedObject(id)).GetEnumerator()
        End Function
    End Class

    Public NotInheritable Class SelectionFilter
        Private ReadOnly mValues As TypedValue()
        Public Sub New(value As TypedValue())
            mValues = value
        End Sub
        Public Function GetFilter() As TypedValue()
            Return mValues
        End Function
    End Class

    ''' <summary>
    ''' The command line. Each prompt is written to Output in AutoCAD's form (Message [Kw1/Kw2] &lt;default&gt;: ),
    ''' followed by the answer read (ReadAnswer) and a line break.
    ''' </summary>
    Public NotInheritable Class Editor
        Inherits DisposableWrapper
        Private Shared mOutput As TextWriter
        Private Shared mAtLineStart As Boolean = True
        Private ReadOnly mDocument As Document
        Private mImplied As ObjectId() = {}
        Private mLastPoint As Point3d

        ''' <summary>Answers queued by Document.SendStringToExecute; read first.</summary>
        Public Shared ReadOnly Sent As New Queue(Of String)
        ''' <summary>Read after Sent (the host sets Console.In); Nothing by default.</summary>
        Public Shared Property Input As TextReader

        ''' <summary>Where prompts and messages go; Console.Out unless set.</summary>
        Public Shared Property Output As TextWriter
            Get
                Return If(mOutput, Console.Out)
            End Get
            Set(value As TextWriter)
                mOutput = value
                mAtLineStart = True
            End Set
        End Property

        ''' <summary>The next answer line (from Sent, then Input), or Nothing at the end of input.</summary>
        Public Shared Function ReadAnswer() As String
            If Sent.Count > 0 Then Return Sent.Dequeue()
            If Input IsNot Nothing Then Return Input.ReadLine()
            Return Nothing
        End Function

        Friend Sub New(document As Document)
            mDocument = document
        End Sub

        Public Property CurrentUserCoordinateSystem As Matrix3d = Matrix3d.Identity

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            Write(If(parameter IsNot Nothing AndAlso parameter.Length > 0, String.Format(message, parameter), message))
        End Sub

        ''' <summary>
        ''' Regen does nothing in this stub, unlike AutoCAD, where it regenerates the drawing so
        ''' that it shows on screen.
        ''' </summary>
        Public Sub Regen()
        End Sub

        ''' <summary>
        ''' Command only writes the command line to Output in this stub and changes nothing in the
        ''' drawing, unlike AutoCAD, which runs the named command with its arguments before
        ''' returning.
        ''' </summary>
        Public Sub Command(ParamArray parameter As Object())
            Say("Command: " & String.Join(" ", parameter) & " (an AutoCAD command the stand-in cannot run)")
        End Sub

        Public Function GetPoint(options As PromptPointOptions) As PromptPointResult
            Return AskPoint(options)
        End Function

        Public Function GetCorner(options As PromptCornerOptions) As PromptPointResult
            Return AskPoint(options)
        End Function

        Public Function GetDouble(options As PromptDoubleOptions) As PromptDoubleResult
            Dim value As Double = options.DefaultValue
            Dim answer As String = Nothing
            Dim status = Ask(options.Message, options.Keywords, If(options.HasDefault, options.DefaultValue.ToString("0.0000", CultureInfo.InvariantCulture), Nothing),
                             options.AllowNone, Function(a) ParseNumber(a, options, False, value), answer)
            Return New PromptDoubleResult(status, answer, If(status = PromptStatus.OK, value, 0))
        End Function

        Public Function GetInteger(options As PromptIntegerOptions) As PromptIntegerResult
            Dim value As Double = options.DefaultValue
            Dim answer As String = Nothing
            Dim status = Ask(options.Message, options.Keywords, If(options.HasDefault, options.DefaultValue.ToString(CultureInfo.InvariantCulture), Nothing),
                             options.AllowNone, Function(a) ParseNumber(a, options, True, value), answer)
            Return New PromptIntegerResult(status, answer, If(status = PromptStatus.OK, CInt(value), 0))
        End Function

        ''' <summary>A keyword gives OK with StringResult = the keyword.</summary>
        Public Function GetKeywords(options As PromptKeywordOptions) As PromptResult
            Dim answer As String = Nothing
            Dim status = Ask(options.Message, options.Keywords, Nothing, options.AllowNone, Function(a) Refuse("Invalid option keyword."), answer)
            Return New PromptResult(If(status = PromptStatus.Keyword, PromptStatus.OK, status), answer)
        End Function

        ''' <summary>The answer line is the string (up to its first space unless AllowSpaces); Enter gives OK with the default, or "".</summary>
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Dim answer = Prompt(options.Message, options.Keywords, If(options.UseDefaultValue, options.DefaultValue, Nothing))
            If answer Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            If answer = "" AndAlso options.UseDefaultValue Then answer = options.DefaultValue
            If Not options.AllowSpaces Then answer = answer.Split(" "c)(0)
            Return New PromptResult(PromptStatus.OK, answer)
        End Function

        ''' <summary>The answer is the entity's handle, optionally followed by a space and the picked point.</summary>
        Public Function GetEntity(options As PromptEntityOptions) As PromptEntityResult
            Dim id As ObjectId = ObjectId.Null
            Dim picked As Point3d
            Dim answer As String = Nothing
            Dim status = Ask(options.Message, options.Keywords, Nothing, options.AllowNone, Function(a) PickEntity(a, options, id, picked), answer)
            If status <> PromptStatus.OK Then Return New PromptEntityResult(status, answer, ObjectId.Null, Point3d.Origin)
            Return New PromptEntityResult(status, answer, id, picked)
        End Function

        ''' <summary>The answer is handles separated by spaces; Enter gives Error.</summary>
        Public Function GetSelection(options As PromptSelectionOptions, filter As SelectionFilter) As PromptSelectionResult
            Dim ids As ObjectId() = Nothing
            Dim answer As String = Nothing
            Dim message = If(String.IsNullOrEmpty(options.MessageForAdding), "Select objects", options.MessageForAdding)
            Dim status = Ask(message, options.Keywords, Nothing, True, Function(a) PickSelection(a, filter, ids), answer)
            If status = PromptStatus.OK Then Return New PromptSelectionResult(status, New SelectionSet(ids))
            Return New PromptSelectionResult(If(status = PromptStatus.None, PromptStatus.Error, status), Nothing)
        End Function

        ''' <summary>Every entity of the current space passing the filter; Error when there is none.</summary>
        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Dim db = mDocument.Database
            Dim found As New List(Of ObjectId)
            Using tr = db.TransactionManager.StartTransaction()
                Dim space = CType(tr.GetObject(db.CurrentSpaceId, OpenMode.ForRead), BlockTableRecord)
                For Each id As ObjectId In space
                    If id.IsErased Then Continue For
                    Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing AndAlso Passes(ent, filter) Then found.Add(id)
                Next
                tr.Commit()
            End Using
            Return Selection(found)
        End Function

        ''' <summary>The pickfirst set (SetImpliedSelection); Error when it is empty.</summary>
        Public Function SelectImplied() As PromptSelectionResult
            Return Selection(mImplied.Where(Function(id) Not id.IsErased).ToList())
        End Function

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            mImplied = If(selectedObjects, New ObjectId() {})
        End Sub

        ''' <summary>The answer line is the file name; Enter takes the initial file name when there is one.</summary>
        Public Function GetFileNameForSave(options As PromptSaveFileOptions) As PromptFileNameResult
            Dim initial = options.InitialFileName
            If String.IsNullOrEmpty(initial) AndAlso options.DeriveInitialFilenameFromDrawingName Then initial = Path.GetFileNameWithoutExtension(mDocument.Name)
            If String.IsNullOrEmpty(initial) Then
                initial = Nothing
            ElseIf Not String.IsNullOrEmpty(options.InitialDirectory) Then
                initial = Path.Combine(options.InitialDirectory, initial)
            End If
            Dim answer As String = Nothing
            Dim status = Ask(options.Message, options.Keywords, initial, False, Function(a) True, answer)
            If status = PromptStatus.OK Then answer = If(answer = "", initial, answer.Trim(""""c))
            Return New PromptFileNameResult(status, answer)
        End Function

        Private Function AskPoint(options As PromptCornerOptionsBase) As PromptPointResult
            Dim p As Point3d
            Dim answer As String = Nothing
            Dim base = If(options.UseBasePoint, options.BasePoint, mLastPoint)
            Dim status = Ask(options.Message, options.Keywords, Nothing, options.AllowNone,
                             Function(a) ParsePoint(a, base, p) OrElse Refuse(If(options.Keywords.Count > 0, "Point or option keyword required.", "Invalid point.")), answer)
            If status <> PromptStatus.OK Then Return New PromptPointResult(status, answer, Point3d.Origin)
            mLastPoint = p
            Return New PromptPointResult(status, answer, p)
        End Function

        Private Function PickEntity(answer As String, options As PromptEntityOptions, ByRef id As ObjectId, ByRef picked As Point3d) As Boolean
            Dim parts = answer.Split(New Char() {" "c}, 2, StringSplitOptions.RemoveEmptyEntries)
            Dim found As ObjectId = ObjectId.Null
            If Not FindEntity(parts(0), found) Then Return Refuse("*Invalid selection*")
            Dim p As Point3d
            Dim reason As String = Nothing
            Using tr = mDocument.Database.TransactionManager.StartTransaction()
                Dim ent = TryCast(tr.GetObject(found, OpenMode.ForRead), Entity)
                If ent Is Nothing Then
                    reason = "*Invalid selection*"
                ElseIf options.Allowed.Count > 0 AndAlso Not options.Allowed.Any(Function(c) If(c.Value, ent.GetType() Is c.Key, c.Key.IsInstanceOfType(ent))) Then
                    reason = options.RejectMessage
                ElseIf Not options.AllowObjectOnLockedLayer AndAlso CType(tr.GetObject(ent.LayerId, OpenMode.ForRead), LayerTableRecord).IsLocked Then
                    reason = "1 was on a locked layer."
                ElseIf parts.Length > 1 Then
                    If Not ParsePoint(parts(1).Trim(), mLastPoint, p) Then reason = "Invalid point."
                ElseIf TypeOf ent Is Curve Then
                    p = CType(ent, Curve).StartPoint.TransformBy(CurrentUserCoordinateSystem.Inverse())
                End If
                tr.Commit()
            End Using
            If reason IsNot Nothing Then Return Refuse(reason)
            id = found
            picked = p
            Return True
        End Function

        Private Function PickSelection(answer As String, filter As SelectionFilter, ByRef ids As ObjectId()) As Boolean
            Dim found As New List(Of ObjectId)
            Using tr = mDocument.Database.TransactionManager.StartTransaction()
                For Each token In answer.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    Dim id As ObjectId = ObjectId.Null
                    If Not FindEntity(token, id) OrElse found.Contains(id) Then Continue For
                    Dim ent = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    If ent IsNot Nothing AndAlso Passes(ent, filter) Then found.Add(id)
                Next
                tr.Commit()
            End Using
            Say(found.Count & " found")
            ids = found.ToArray()
            Return found.Count > 0
        End Function

        Private Function FindEntity(hex As String, ByRef id As ObjectId) As Boolean
            Dim value As Long
            If Not Long.TryParse(hex, NumberStyles.HexNumber, CultureInfo.InvariantCulture, value) Then Return False
            Return mDocument.Database.TryGetObjectId(New Handle(value), id) AndAlso Not id.IsErased
        End Function

        Private Shared Function Selection(ids As List(Of ObjectId)) As PromptSelectionResult
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids.ToArray()))
        End Function

        Private Shared Function Passes(ent As Entity, filter As SelectionFilter) As Boolean
            If filter Is Nothing OrElse filter.GetFilter() Is Nothing Then Return True
            Return Evaluate(ent, filter.GetFilter(), 0, "AND")
        End Function

        ' Evaluates the filter's items from i to the group's closing -4 operator (or the end), joined by the group's operator.
        Private Shared Function Evaluate(ent As Entity, items As TypedValue(), ByRef i As Integer, op As String) As Boolean
            Dim results As New List(Of Boolean)
            While i < items.Length
                Dim tv = items(i)
                i += 1
                If tv.TypeCode = DxfCode.Operator Then
                    Dim word = CStr(tv.Value).Trim().ToUpperInvariant()
                    If Not word.StartsWith("<") Then Exit While
                    results.Add(Evaluate(ent, items, i, word.Substring(1)))
                Else
                    results.Add(Test(ent, tv))
                End If
            End While
            ' Only OR is handled on its own here, so a "<NOT" or "<XOR" group is joined like AND.
            ' In AutoCAD, a NOT group negates its single operand and an XOR group needs exactly
            ' one of its two operands to be true.
            Select Case op
                Case "OR" : Return results.Any(Function(r) r)
                Case Else : Return results.All(Function(r) r)
            End Select
        End Function

        Private Shared Function Test(ent As Entity, tv As TypedValue) As Boolean
            Dim patterns = CStr(tv.Value).Split(","c).Select(Function(s) s.Trim().ToUpperInvariant())
            Select Case tv.TypeCode
                Case DxfCode.Start : Return patterns.Any(Function(s) RXObject.GetClass(ent.GetType()).DxfName.ToUpperInvariant() Like s)
                Case DxfCode.ExtendedDataRegAppName : Return patterns.Any(Function(s) If(s = "*", ent.XData IsNot Nothing, ent.GetXDataForApplication(s) IsNot Nothing))
                ' In this stub, any other DXF code lets every entity pass, for example 8 for a
                ' layer name or 62 for a color. AutoCAD filters on those codes as well.
                Case Else : Return True
            End Select
        End Function

        ' Asks until an answer is accepted. OK: answer is the accepted text ("" when the default is taken);
        ' Keyword: answer is the keyword's global name; None: Enter where allowed; Cancel: *Cancel* or end of input.
        Private Shared Function Ask(message As String, keywords As KeywordCollection, defaultText As String, allowNone As Boolean,
                                    accept As Func(Of String, Boolean), ByRef answer As String) As PromptStatus
            Do
                answer = Prompt(message, keywords, defaultText)
                If answer Is Nothing Then Return PromptStatus.Cancel
                If answer = "" Then
                    If allowNone Then Return PromptStatus.None
                    If defaultText IsNot Nothing Then Return PromptStatus.OK
                Else
                    Dim kw = keywords?.Match(answer)
                    If kw IsNot Nothing Then
                        answer = kw
                        Return PromptStatus.Keyword
                    End If
                    If accept(answer) Then Return PromptStatus.OK
                End If
            Loop
        End Function

        ' Writes the prompt, reads the answer and echoes it; Nothing on *Cancel* or at the end of input.
        Private Shared Function Prompt(message As String, keywords As KeywordCollection, defaultText As String) As String
            Dim text = If(message, "").Trim(ControlChars.Cr, ControlChars.Lf, " "c).TrimEnd(":"c).TrimEnd()
            If keywords IsNot Nothing AndAlso keywords.Count > 0 Then text &= " [" & String.Join("/", keywords.Items) & "]"
            If defaultText IsNot Nothing Then text &= " <" & defaultText & ">"
            EndLine()
            Write(text & ": ")
            Dim answer = ReadAnswer()
            Write(If(answer, "*Cancel*"), True)
            If answer Is Nothing OrElse answer.Trim().Equals("*Cancel*", StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return answer.Trim()
        End Function

        Private Shared Function ParseNumber(answer As String, options As PromptNumericalOptions, integerOnly As Boolean, ByRef value As Double) As Boolean
            Dim v As Double
            If integerOnly Then
                Dim n As Integer
                If Not Integer.TryParse(answer, NumberStyles.Integer, CultureInfo.InvariantCulture, n) Then Return Refuse("Requires an integer value.")
                v = n
            ElseIf Not Double.TryParse(answer, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then
                Return Refuse("Requires numeric value.")
            End If
            If (v = 0 AndAlso Not options.AllowZero) OrElse (v < 0 AndAlso Not options.AllowNegative) Then
                Return Refuse(If(options.AllowZero, "Value must be positive.", If(options.AllowNegative, "Value must be nonzero.", "Value must be positive and nonzero.")))
            End If
            value = v
            Return True
        End Function

        ' A point "x,y" or "x,y,z"; "@dx,dy[,dz]" (or "@" alone) is relative to basePoint.
        Private Shared Function ParsePoint(answer As String, basePoint As Point3d, ByRef p As Point3d) As Boolean
            Dim relative = answer.StartsWith("@")
            Dim body = If(relative, answer.Substring(1).Trim(), answer)
            Dim parts = If(relative AndAlso body = "", {"0", "0"}, body.Split(","c))
            If parts.Length < 2 OrElse parts.Length > 3 Then Return False
            Dim c(2) As Double
            For i = 0 To parts.Length - 1
                If Not Double.TryParse(parts(i), NumberStyles.Float, CultureInfo.InvariantCulture, c(i)) Then Return False
            Next
            p = If(relative, New Point3d(basePoint.X + c(0), basePoint.Y + c(1), basePoint.Z + c(2)), New Point3d(c(0), c(1), c(2)))
            Return True
        End Function

        Private Shared Function Refuse(message As String) As Boolean
            If Not String.IsNullOrEmpty(message) Then Say(message)
            Return False
        End Function

        Private Shared Sub Write(text As String, Optional endLine As Boolean = False)
            Output.Write(text)
            If endLine Then Output.WriteLine()
            If endLine Then
                mAtLineStart = True
            ElseIf Not String.IsNullOrEmpty(text) Then
                mAtLineStart = text.EndsWith(vbLf)
            End If
        End Sub

        ''' <summary>Stand-in hook: writes a message on a line of its own.</summary>
        Friend Shared Sub Say(message As String)
            EndLine()
            Write(If(message, "").Trim(ControlChars.Cr, ControlChars.Lf), True)
        End Sub

        ''' <summary>Stand-in hook: ends the output line that a message left open.</summary>
        Friend Shared Sub EndLine()
            If Not mAtLineStart Then Write("", True)
        End Sub
    End Class

End Namespace
