' Stand-in host for AutoCAD: loads a plug-in, runs the commands of a script read from standard input, prints the drawing.
Imports System.Globalization
Imports System.Linq
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

''' <summary>
''' Loads the plug-in assemblies named as arguments or by ACAD_PLUGIN, starts each non-abstract
''' IExtensionApplication among their types, and maps the global name of every CommandMethod to its
''' method, ignoring case. Script lines from standard input then run as commands, built-in ones
''' before plug-in ones of the same name; a line that names neither is first offered as an answer to
''' the open modeless dialogs, and is reported as unknown only if they don't take it. After each
''' command the document's CommandEnded is raised, a gripped selection becomes the implied
''' selection, and newly opened modeless dialogs are printed. When input ends, the drawing's layers
''' and blocks are printed, model space first, with their entities, xdata, overrule drawing and
''' attributes, and the applications are terminated; Guard keeps a failing step from ending the
''' script.
''' </summary>
Public Module Host
    ReadOnly PluginCommands As New Dictionary(Of String, (Name As String, Method As MethodInfo))(StringComparer.OrdinalIgnoreCase)
    ReadOnly Instances As New Dictionary(Of Type, Object)

    <STAThread>
    Function Main(args As String()) As Integer
        Dim paths = If(args.Length > 0, args, {Environment.GetEnvironmentVariable("ACAD_PLUGIN")})
        If String.IsNullOrEmpty(paths(0)) Then
            Console.Error.WriteLine("usage: mono acad.exe PLUGIN.dll [MORE.dll ...] < script   (or set ACAD_PLUGIN)")
            Return 2
        End If
        Dim doc = Application.DocumentManager.MdiActiveDocument
        Dim types As New List(Of Type)
        For Each path In paths
            Try
                types.AddRange(Assembly.LoadFrom(IO.Path.GetFullPath(path)).GetTypes())
            Catch ex As ReflectionTypeLoadException
                types.AddRange(ex.Types.Where(Function(t) t IsNot Nothing))
            End Try
        Next
        Dim apps = types.Where(Function(t) GetType(IExtensionApplication).IsAssignableFrom(t) AndAlso Not t.IsAbstract).
            Select(Function(t) CType(Activator.CreateInstance(t), IExtensionApplication)).ToList()
        For Each app In apps
            Guard(AddressOf app.Initialize)
        Next
        For Each t In types
            For Each m In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.DeclaredOnly)
                For Each a As CommandMethodAttribute In m.GetCustomAttributes(GetType(CommandMethodAttribute), False)
                    PluginCommands(a.GlobalName) = (a.GlobalName, m)
                Next
            Next
        Next

        Editor.Input = Console.In
        Dialogs.Start()
        Do
            Dim line = Editor.ReadAnswer()
            If line Is Nothing Then Exit Do
            line = line.Trim()
            If line = "" Then Continue Do
            If Not Builtins.Commands.ContainsKey(line) AndAlso Not PluginCommands.ContainsKey(line) AndAlso Dialogs.AnswerModeless(line) Then Continue Do
            Say("Command: " & line)
            Dim cmd As (Name As String, Method As MethodInfo) = Nothing
            If Builtins.Commands.ContainsKey(line) Then
                cmd.Name = line.ToUpperInvariant()
                Guard(Sub() Builtins.Run(line))
            ElseIf PluginCommands.TryGetValue(line, cmd) Then
                Dim m = cmd.Method
                Guard(Sub() m.Invoke(If(m.IsStatic, Nothing, Instance(m.DeclaringType)), Nothing))
            Else
                Say("Unknown command """ & line.ToUpperInvariant() & """.  Press F1 for help.")
                Continue Do
            End If
            Guard(Sub() doc.RaiseCommandEnded())
            If Builtins.Gripped IsNot Nothing Then doc.Editor.SetImpliedSelection(Builtins.Gripped)
            Builtins.Gripped = Nothing
            Dialogs.PrintNewModeless()
        Loop

        PrintDrawing(doc.Database)
        For Each app In apps
            Guard(AddressOf app.Terminate)
        Next
        Return 0
    End Function

    Function Instance(t As Type) As Object
        If Not Instances.ContainsKey(t) Then Instances(t) = Activator.CreateInstance(t, True)
        Return Instances(t)
    End Function

    ''' <summary>Runs an action; an exception is written as a message (the full trace to stderr) and the script goes on.</summary>
    Sub Guard(action As Action)
        Try
            action()
        Catch ex As System.Exception
            Dim e = If(TypeOf ex Is TargetInvocationException AndAlso ex.InnerException IsNot Nothing, ex.InnerException, ex)
            Say("*Error* " & e.GetType().Name & ": " & e.Message)
            Console.Error.WriteLine(e.ToString())
        End Try
    End Sub

    ''' <summary>Writes a line through the editor, so that its output and its open-line tracking stay together.</summary>
    Sub Say(text As String)
        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(text & vbLf)
    End Sub

    Function F(d As Double) As String
        If Math.Abs(d) < 0.000000001 Then d = 0
        Return d.ToString("G6", CultureInfo.InvariantCulture)
    End Function

    Function P(pt As Point3d) As String
        Return "(" & F(pt.X) & "," & F(pt.Y) & "," & F(pt.Z) & ")"
    End Function

    Function Deg(radians As Double) As String
        Return F(radians * 180 / Math.PI)
    End Function

    Sub PrintDrawing(db As Database)
        Using tr = db.TransactionManager.StartTransaction()
            Say("Layers:")
            For Each id As ObjectId In CType(tr.GetObject(db.LayerTableId, OpenMode.ForRead), LayerTable)
                Dim layer = CType(tr.GetObject(id, OpenMode.ForRead), LayerTableRecord)
                Say("  " & layer.Name & " colour " & layer.Color.ColorIndex)
            Next
            Dim blocks As New List(Of BlockTableRecord)
            For Each id As ObjectId In CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                blocks.Add(CType(tr.GetObject(id, OpenMode.ForRead), BlockTableRecord))
            Next
            For Each btr In blocks.OrderBy(Function(b) b.Name <> BlockTableRecord.ModelSpace)
                Dim ids = btr.Cast(Of ObjectId)().ToList()
                If ids.Count = 0 AndAlso btr.Name = BlockTableRecord.PaperSpace Then Continue For
                Say("Block " & btr.Name & ":")
                For Each id In ids
                    Guard(Sub() PrintEntity(CType(tr.GetObject(id, OpenMode.ForRead), Entity), "  "))
                Next
            Next
            tr.Commit()
        End Using
    End Sub

    Sub PrintEntity(ent As Entity, indent As String)
        Dim s = ent.Handle.ToString() & " " & RXObject.GetClass(ent.GetType()).Name & " layer " & ent.Layer
        If ent.ColorIndex <> 256 Then s &= " colour " & ent.ColorIndex
        If TypeOf ent Is Line Then
            Dim l = CType(ent, Line)
            s &= " " & P(l.StartPoint) & " " & P(l.EndPoint)
        ElseIf TypeOf ent Is Polyline Then
            Dim pl = CType(ent, Polyline)
            For i = 0 To pl.NumberOfVertices - 1
                s &= " " & P(pl.GetPoint3dAt(i)) & If(pl.GetBulgeAt(i) <> 0, " bulge " & F(pl.GetBulgeAt(i)), "")
            Next
            If pl.Closed Then s &= " closed"
        ElseIf TypeOf ent Is Circle Then
            Dim c = CType(ent, Circle)
            s &= " center " & P(c.Center) & " radius " & F(c.Radius)
        ElseIf TypeOf ent Is DBPoint Then
            s &= " " & P(CType(ent, DBPoint).Position)
        ElseIf TypeOf ent Is DBText Then
            Dim t = CType(ent, DBText)
            If TypeOf ent Is AttributeReference Then s &= " tag " & CType(ent, AttributeReference).Tag
            If TypeOf ent Is AttributeDefinition Then s &= " tag " & CType(ent, AttributeDefinition).Tag
            s &= " """ & t.TextString & """ at " & P(t.Position) & " height " & F(t.Height) & " rotation " & Deg(t.Rotation)
        ElseIf TypeOf ent Is BlockReference Then
            Dim br = CType(ent, BlockReference)
            s &= " block " & br.Name & " at " & P(br.Position) & " rotation " & Deg(br.Rotation) &
                " scale " & F(br.ScaleFactors.X) & "," & F(br.ScaleFactors.Y) & "," & F(br.ScaleFactors.Z)
        ElseIf TypeOf ent Is RotatedDimension Then
            Dim d = CType(ent, RotatedDimension)
            s &= " " & P(d.XLine1Point) & " " & P(d.XLine2Point) & " line " & P(d.DimLinePoint) & " rotation " & Deg(d.Rotation)
        ElseIf TypeOf ent Is AlignedDimension Then
            Dim d = CType(ent, AlignedDimension)
            s &= " " & P(d.XLine1Point) & " " & P(d.XLine2Point) & " line " & P(d.DimLinePoint)
        End If
        If TypeOf ent Is Dimension Then s &= " measurement " & F(CType(ent, Dimension).Measurement)
        Say(indent & s)

        Dim xdata = ent.XData
        If xdata IsNot Nothing Then
            Dim group As String = Nothing
            For Each tv As TypedValue In xdata
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    If group IsNot Nothing Then Say(group)
                    group = indent & "  xdata " & tv.Value & ":"
                Else
                    group &= " " & If(TypeOf tv.Value Is Point3d, P(tv.Value), If(TypeOf tv.Value Is Double, F(tv.Value), Convert.ToString(tv.Value, CultureInfo.InvariantCulture)))
                End If
            Next
            If group IsNot Nothing Then Say(group)
        End If
        If Overrule.HasOverrule(ent, GetType(DrawableOverrule)) Then
            Dim wd As New WorldDraw()
            ent.WorldDraw(wd)
            Say(indent & "  drawn by overrule:")
            For Each drawn In wd.Geometry.Drawn
                Say(indent & "    " & drawn)
            Next
        End If
        If TypeOf ent Is BlockReference Then
            For Each id As ObjectId In CType(ent, BlockReference).AttributeCollection
                PrintEntity(CType(id.GetObject(OpenMode.ForRead), Entity), indent & "  ")
            Next
        End If
    End Sub
End Module
