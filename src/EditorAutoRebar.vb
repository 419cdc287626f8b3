' Wraps the AutoCAD editor prompts used by the rebar commands. It covers numeric prompts for
' diameters, cover, chair dimensions, spacing and bar counts, point prompts for bar vertices,
' arcs, corners and hooked-bar centers, entity picks checked against extended data, and
' whole-drawing selections filtered by entity type and registered application name. The numeric
' prompts share state through Last: each reads a stored millimeter value, converts it to the
' display unit or bar size as the default, and on OK converts the answer back to millimeters and
' writes it to the same Last field, so the next prompt offers it. Most point prompts allow Enter
' and add keywords, and they return the raw result, so callers branch on OK, None, Keyword or
' Cancel (the aliases below).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
' Collection of basic command line prompts asking for user input.
Public Class EditorAutoRebar

    ''' <summary>
    ''' Short aliases for the four statuses callers compare prompt results against; the trailing
    ''' numbers are the existing notes on each status.
    ''' </summary>
    Public Const OK As PromptStatus = PromptStatus.OK '5100
    Public Const ESC As PromptStatus = PromptStatus.Cancel '-5002
    Public Const INVIO As PromptStatus = PromptStatus.None '5000
    Public Const KEY As PromptStatus = PromptStatus.Keyword '-5005

    ''' <summary>
    ''' Chooses the remembered diameter for the bar type and hands it to the two-argument overload.
    ''' A type not listed in the Select leaves defaultValue_mm at 0, and that 0 is passed on as the
    ''' default.
    ''' </summary>
    Public Shared Function GetDiameter_rebarUnitOrSize(ByVal rebarType As Utility.RebarType) As PromptDoubleResult
        Dim defaultValue_mm As Double
        ' default value
        Select Case rebarType
            Case Utility.RebarType.Rebar
                defaultValue_mm = Last.RebarDiameter_mm
            Case Utility.RebarType.Stirrup
                defaultValue_mm = Last.StirrupDiameter_mm
            Case Utility.RebarType.Crosstie
                defaultValue_mm = Last.CrosstieDiameter_mm
            Case Utility.RebarType.Chair
                defaultValue_mm = Last.ChairDiameter_mm
        End Select

        Return GetDiameter_rebarUnitOrSize(rebarType, defaultValue_mm)
    End Function

    ''' <summary>
    ''' Asks for a diameter either in the configured diameter unit or as an imperial bar size
    ''' number, depending on Options. On OK, the answer is converted to millimeters and stored in
    ''' the Last field that belongs to rebarType. The returned result still holds the value exactly
    ''' as typed, in display unit or bar size, not the millimeter value that was stored.
    ''' </summary>
    Public Shared Function GetDiameter_rebarUnitOrSize(ByVal rebarType As Utility.RebarType, ByVal defaultValue_mm As Double) As PromptDoubleResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim msg1 As String
        Dim poptions As PromptDoubleOptions
        Dim presult As PromptDoubleResult

        ' choose between metric unit and imperial unit for rebar
        Dim UseImperialBarSizes As Boolean = zalranex.AutoRebar.Options.Current.Units.UseImperialBarSizes

        If Not UseImperialBarSizes Then
            ' The message starts with a carriage return so the prompt is written from the start of
            ' the command line.
            msg1 = "" & vbCr & "Specify diameter (" & Options.Current.Units.RebarDiameterUnit.ToString & ")"

        Else
            msg1 = "" & vbCr & "Specify bar size #"
        End If
        poptions = New PromptDoubleOptions(msg1)
        ' The editor itself rejects zero and negative input and asks again, so a typed OK value is
        ' always positive.
        poptions.AllowZero = False
        poptions.AllowNegative = False

        Select Case Options.Current.Units.UseImperialBarSizes
            Case False
                ' default value in mm
                poptions.DefaultValue = Units.Convert(defaultValue_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit)
            Case True
                ' convert mm to bar size # for default
                poptions.DefaultValue = Units.ConvertToImperialBarSize_imp(defaultValue_mm)
        End Select

        ' first value check
        presult = ed.GetDouble(poptions)

        ' Only an OK answer touches Last; Cancel leaves the remembered diameters as they were.
        If presult.Status = PromptStatus.OK Then
            Dim val As Double

            If Not Options.Current.Units.UseImperialBarSizes Then
                ' convert to mm
                val = Units.Convert(presult.Value, Options.Current.Units.RebarDiameterUnit, UnitsValue.Millimeters)
            Else
                ' convert bar size # to mm
                val = Units.ConvertFromImperialBarSize_mm(presult.Value)
            End If

            ' This write-back mirrors the read in the one-argument overload. A bar type missing
            ' from both has no remembered diameter.
            Select Case rebarType
                Case Utility.RebarType.Rebar
                    Last.RebarDiameter_mm = val
                Case Utility.RebarType.Stirrup
                    Last.StirrupDiameter_mm = val
                Case Utility.RebarType.Crosstie
                    Last.CrosstieDiameter_mm = val
                Case Utility.RebarType.Chair
                    Last.ChairDiameter_mm = val

            End Select


        End If
        Return presult
    End Function

    ''' <summary>
    ''' Prompts for the first vertex of a bar. There is no base point, so no rubber band is drawn.
    ''' AllowNone lets Enter return status None (INVIO) instead of a point.
    ''' </summary>
    Public Shared Function GetVertice1() As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify start point")
        myPromptPointOptions.AllowNone = True
        Return ed.GetPoint(myPromptPointOptions)
    End Function
    Public Shared Function GetVertice2(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        ' AutoCAD appends the keyword list to the message, so "or" reads as "Specify next point or
        ' [Arc]".
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify next point or")
        ' Arc is the only keyword here. Undo, Bending and Hook are offered from the third vertex
        ' on, in GetVerticeSuccessivo.
        myPromptPointOptions.Keywords.Add("Arc")
        myPromptPointOptions.UseBasePoint = True
        ' The rubber band line is drawn from the previous vertex to the cursor.
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.AllowNone = True
        Return ed.GetPoint(myPromptPointOptions)
    End Function
    ''' <summary>
    ''' Prompts for the middle point of a three-point arc, with a dashed rubber band from basePoint.
    ''' It offers Node, and Enter is allowed.
    ''' </summary>
    Public Shared Function GetCalandratura2di3(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify second point on arc or")
        myPromptPointOptions.Keywords.Add("Node")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.UseDashedLine = True
        myPromptPointOptions.AllowNone = True
        Return ed.GetPoint(myPromptPointOptions)
    End Function
    ''' <summary>
    ''' Prompts for the end point of a three-point arc. Because AllowNone is False, an empty Enter
    ''' is not accepted. The user must pick a point, choose Node or Undo, or cancel.
    ''' </summary>
    Public Shared Function GetCalandratura3di3(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify end point on arc or")
        myPromptPointOptions.Keywords.Add("Node")
        myPromptPointOptions.Keywords.Add("Undo")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.UseDashedLine = True
        myPromptPointOptions.AllowNone = False
        Return ed.GetPoint(myPromptPointOptions)
    End Function
    ''' <summary>
    ''' Prompts for each vertex after the second and offers every drawing option. When a keyword is
    ''' chosen, the status is Keyword and the keyword name comes back in StringResult, not as a
    ''' point.
    ''' </summary>
    Public Shared Function GetVerticeSuccessivo(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify next point or")
        myPromptPointOptions.Keywords.Add("Arc")
        myPromptPointOptions.Keywords.Add("Bending")
        myPromptPointOptions.Keywords.Add("Hook")
        myPromptPointOptions.Keywords.Add("Undo")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.AllowNone = True
        Return ed.GetPoint(myPromptPointOptions)
    End Function
    ''' <summary>
    ''' Prompts for an arc end point. It is the same as GetCalandratura3di3 except that Bending and
    ''' Hook are also offered and Enter is allowed, returning status None.
    ''' </summary>
    Public Shared Function GetCalandratura(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify end point on arc or")
        myPromptPointOptions.Keywords.Add("Node")
        myPromptPointOptions.Keywords.Add("Bending")
        myPromptPointOptions.Keywords.Add("Hook")
        myPromptPointOptions.Keywords.Add("Undo")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.AllowNone = True
        myPromptPointOptions.UseDashedLine = True
        Return ed.GetPoint(myPromptPointOptions)
    End Function
    ''' <summary>
    ''' Only zero is rejected by the editor. Negative angles pass, because AllowNegative keeps its
    ''' default, and the ±360 limit in the message is left to the caller to check.
    ''' </summary>
    Public Shared Function GetPiega() As PromptDoubleResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptDoubleOptions As PromptDoubleOptions
        myPromptDoubleOptions = New PromptDoubleOptions("" & vbCrLf & "Specify bending angle (-360° < angle < +360°) or")
        myPromptDoubleOptions.AllowZero = False
        With myPromptDoubleOptions
            .Keywords.Add("Node")
            .Keywords.Add("Arc")
            .Keywords.Add("Hook")
            .Keywords.Add("Undo")
            ' No default value is set and Enter is not allowed, so the prompt ends only with a
            ' number, a keyword or Cancel.
            .AllowNone = False
        End With
        Return ed.GetDouble(myPromptDoubleOptions)
    End Function
    ''' <summary>
    ''' Hook side is a pure keyword prompt. StringResult holds Right, Left or Undo, and Enter cannot
    ''' end it empty.
    ''' </summary>
    Public Shared Function GetGancio() As PromptResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptKeywordOptions As PromptKeywordOptions
        myPromptKeywordOptions = New PromptKeywordOptions("" & vbCrLf & "Specify hook side")
        With myPromptKeywordOptions
            .Keywords.Add("Right")
            .Keywords.Add("Left")
            .Keywords.Add("Undo")
            .AllowNone = False
        End With
        Return ed.GetKeywords(myPromptKeywordOptions)
    End Function
    ''' <summary>
    ''' Repeats the pick until a lightweight polyline carrying "AReb.Rebar" extended data is
    ''' chosen, or the status is not OK. Rejected picks re-prompt without a message.
    ''' </summary>
    Public Shared Function GetRebar() As PromptEntityResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim entopts As PromptEntityOptions
        ' The reject message repeats the prompt, so a pick of a non-polyline simply asks again.
        entopts = New PromptEntityOptions(vbLf & "Select rebar:")
        entopts.SetRejectMessage(vbLf & "Select rebar:")
        ' True means an exact class match: only lightweight Polyline entities are accepted, not
        ' classes derived from it.
        entopts.AddAllowedClass(GetType(Polyline), True)
        entopts.AllowNone = False
        ' The editor rejects picks on locked layers before the extended-data test runs.
        entopts.AllowObjectOnLockedLayer = False

        Dim entres As PromptEntityResult
        While True
            entres = ed.GetEntity(entopts)
            If entres.Status <> PromptStatus.OK Then Exit While
            Dim myEnt As Polyline
            ' The transaction is used only to open the entity for reading. Leaving the Using
            ' block, including by Exit While, disposes it without Commit, which discards nothing
            ' since nothing was changed.
            Using trans As Transaction = doc.TransactionManager.StartTransaction
                ' This cast cannot meet another class, because AddAllowedClass already restricted
                ' the pick to Polyline.
                myEnt = CType(entres.ObjectId.GetObject(OpenMode.ForRead), Polyline)

                If AutoRebarX.Xdata.XdataX.HasXdataX(myEnt, "AReb.Rebar") Then
                    Exit While
                End If
            End Using
        End While

        ' Returns either the accepted pick with status OK, or the first non-OK result, such as
        ' Cancel; callers test Status.
        Return entres
    End Function

    ''' <summary>
    ''' Uses the same loop as GetRebar, but the acceptance test is XdataRebar.ContainsRebarXData
    ''' instead of the "AReb.Rebar" check. A rejected polyline re-prompts silently.
    ''' </summary>
    Public Shared Function Get2ndRebar() As PromptEntityResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim entopts As PromptEntityOptions
        entopts = New PromptEntityOptions(vbLf & "Select second Rebar for variable Mark:")
        entopts.SetRejectMessage(vbLf & "Select second Rebar for variable Mark:")
        entopts.AddAllowedClass(GetType(Polyline), True)
        entopts.AllowNone = False
        entopts.AllowObjectOnLockedLayer = False

        Dim entres As PromptEntityResult
        While True
            entres = ed.GetEntity(entopts)
            If entres.Status <> PromptStatus.OK Then Exit While
            Dim myEnt As Polyline
            Using trans As Transaction = doc.TransactionManager.StartTransaction
                myEnt = CType(entres.ObjectId.GetObject(OpenMode.ForRead), Polyline)

                If XdataRebar.ContainsRebarXData(myEnt) Then
                    Exit While
                End If
            End Using
        End While

        Return entres
    End Function

    ''' <summary>
    ''' Prompts for a node to insert, with a rubber band from basePoint and no keywords; Enter
    ''' returns None.
    ''' </summary>
    Public Shared Function GetVerticeAggiunto(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify node to add")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.AllowNone = True
        Return ed.GetPoint(myPromptPointOptions)
    End Function

    ''' <summary>
    ''' Get AutoRebar entity by prompting user.
    ''' </summary>
    ''' <returns>AREntityResult. It could contain anything, but it won't be null.</returns>
    Public Shared Function GetAutoRebarObject() As AREntityResult
        ' No class filter is set, so any entity can be picked. Each pick that IsEntityX refuses
        ' prints a message and asks again.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim entopts As PromptEntityOptions

        entopts = New PromptEntityOptions(vbLf & "Select AutoRebar entity")

        ' Declared without a type, so result is an Object. It is converted to AREntityResult on
        ' return. Because the loop body runs at least once, result is never Nothing at the Return
        ' below.
        Dim result

        ' Try to select until we find a AutoRebar entity or exit the loop
        While True
            ' A fresh result for every attempt, so a refused pick's data is not carried into the
            ' next try.
            result = New AREntityResult

            result.PromptEntityResult = ed.GetEntity(entopts)
            If result.PromptEntityResult.Status = PromptStatus.OK Then
                ' IsEntityX receives the picked ObjectId together with result.RegAppName. A True
                ' answer ends the method at once with the OK result.
                If zalranex.AutoRebarX.Tools.IsEntityX(result.PromptEntityResult.ObjectId, result.RegAppName) Then
                    Return result   'Return result because operation have succeeded
                Else
                    ' Report result.Explanation and prepare to select a new object

                    ed.WriteMessage(vbLf & "The selected object is not an AutoRebar entity.")
                End If
            Else
                ' Break loop as we didn't select anything at all
                Exit While
            End If

        End While

        ' Reached only after a non-OK pick, for example Cancel. The result then carries that
        ' status, and callers must check PromptEntityResult.Status before using the ObjectId.
        Return result

    End Function

    ''' <summary>
    ''' PROMPT for concrete cover
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetConcreteCover_rebarUnits() As PromptDoubleResult

        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim myPromptDoubleOptions As PromptDoubleOptions

        ' Cover is always asked in the diameter unit. Unlike the diameter prompts, there is no
        ' bar-size branch here.
        myPromptDoubleOptions = New PromptDoubleOptions(vbCr & "Specify concrete cover (" & Options.Current.Units.RebarDiameterUnit.ToString & ")")
        ' Zero cover is accepted, unlike diameters; negative values are still refused.
        myPromptDoubleOptions.AllowZero = True
        myPromptDoubleOptions.AllowNegative = False

        ' convert default value stored in mm to rebar unit

        myPromptDoubleOptions.DefaultValue = Units.Convert(Last.ConcreteCover_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit)


        Dim result As PromptDoubleResult = ed.GetDouble(myPromptDoubleOptions)

        If result.Status = PromptStatus.OK Then
            ' Only OK stores the cover, converted back to millimeters, in Last.ConcreteCover_mm
            ' for the next call's default.
            Last.ConcreteCover_mm = Units.Convert(result.Value, Options.Current.Units.RebarDiameterUnit, UnitsValue.Millimeters)
        End If

        Return result
    End Function


    ''' <summary>
    ''' PROMPT for first corner point 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetConcreteCorner1(ByVal myPromptPointOptions As PromptPointOptions) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' Uses the options supplied by the caller without changes; GetMyPromptPointOptions builds
        ' such options.
        Return ed.GetPoint(myPromptPointOptions)
    End Function

    ''' <summary>
    ''' PROMPT for opposite corner point 
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetConcreteCorner2(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim myPromptPointOptions As PromptCornerOptions

        ' GetCorner draws a rectangle from basePoint to the cursor while the user picks the
        ' opposite corner.
        myPromptPointOptions = New PromptCornerOptions("" & vbCrLf & "Specify opposite corner", basePoint)

        ' Enter returns status None instead of a corner point.
        myPromptPointOptions.AllowNone = True

        Return ed.GetCorner(myPromptPointOptions)
    End Function

    ''' <summary>
    ''' PROMPT for hooked diameter
    ''' </summary>
    ''' <param name="index"></param>
    ''' <returns></returns>
    Public Shared Function GetHookedDiameter_RebarUnitOrSize(ByVal index As Byte) As PromptDoubleResult
        ' The index picks the storage slot: 1 uses HookedDiameter1_mm and any other value uses
        ' HookedDiameter2_mm. For example, index 3 reads and writes slot 2 while the message still
        ' says "3".
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' choose between metric unit and imperial unit for rebar
        Dim UseImperialBarSizes As Boolean = zalranex.AutoRebar.Options.Current.Units.UseImperialBarSizes

        Dim msg1 As String
        Dim defaultValue_mm As Double
        If Not UseImperialBarSizes Then
            msg1 = vbCr & "Specify hooked diameter " & index.ToString & " (" & Options.Current.Units.RebarDiameterUnit.ToString & ")"

        Else
            msg1 = vbCr & "Specify hooked bar " & index.ToString & " size #"
        End If

        ' default value
        If index = 1 Then
            defaultValue_mm = Last.HookedDiameter1_mm
        Else
            defaultValue_mm = Last.HookedDiameter2_mm
        End If


        Dim myPromptDoubleOptions As New PromptDoubleOptions(msg1)
        myPromptDoubleOptions.AllowZero = False
        myPromptDoubleOptions.AllowNegative = False

        Select Case Options.Current.Units.UseImperialBarSizes
            Case False
                ' default value in mm
                myPromptDoubleOptions.DefaultValue = Units.Convert(defaultValue_mm, UnitsValue.Millimeters, Options.Current.Units.RebarDiameterUnit)
            Case True
                ' convert mm to bar size # for default
                myPromptDoubleOptions.DefaultValue = Units.ConvertToImperialBarSize_imp(defaultValue_mm)

        End Select


        ' first value check
        Dim result As PromptDoubleResult = ed.GetDouble(myPromptDoubleOptions)

        ' On OK, the answer is converted to millimeters and stored in the slot chosen by the same
        ' index rule as the default.
        If result.Status = PromptStatus.OK Then

            Dim value As Double

            If Not Options.Current.Units.UseImperialBarSizes Then
                ' convert to mm
                value = Units.Convert(result.Value, Options.Current.Units.RebarDiameterUnit, UnitsValue.Millimeters)

            Else
                ' convert bar size # to mm
                value = Units.ConvertFromImperialBarSize_mm(result.Value)
            End If

            If index = 1 Then
                Last.HookedDiameter1_mm = value
            Else
                Last.HookedDiameter2_mm = value
            End If

        End If

        Return result
    End Function

    ''' <summary>
    ''' SET OPTION FOR PROMPT HookedBarCenter1
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetMyPromptPointOptions() As PromptPointOptions

        ' Builds the options for the first hooked-bar center, to be passed to GetHookedBarCenter1.
        ' There is no base point and Enter is allowed.
        Dim result As PromptPointOptions
        result = New PromptPointOptions("" & vbCrLf & "Specify center of hooked bar 1")

        result.AllowNone = True

        Return result
    End Function

    ''' <summary>
    ''' GET POINT FOR HOOKED BAR CENTER 1
    ''' </summary>
    ''' <param name="myPromptPointOptions"></param>
    ''' <returns></returns>
    Public Shared Function GetHookedBarCenter1(ByVal myPromptPointOptions As PromptPointOptions) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' Returns the editor's answer to the options it is given; Enter yields None when those
        ' options allow it.
        Return ed.GetPoint(myPromptPointOptions)
    End Function

    ''' <summary>
    ''' GET POINT FOR HOOKED BAR CENTER 2
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetHookedBarCenter2(ByVal basepoint As Point3d) As PromptPointResult
        ' Prompts for the second hooked-bar center, with a rubber band from basepoint, normally
        ' the first center.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify center of hooked bar 2")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basepoint
        myPromptPointOptions.AllowNone = True

        Return ed.GetPoint(myPromptPointOptions)
    End Function

    ''' <summary>
    ''' Get chair dimension from user (for given dimension)
    ''' </summary>
    ''' <param name="wichDimension"></param>
    ''' <returns></returns>
    Public Shared Function GetChairDimension_ud(ByVal wichDimension As Chair.WhichDimension) As PromptDoubleResult
        ' Chair dimensions are asked in the model unit, not the diameter unit, and are kept in
        ' millimeters in Last.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim myPromptDoubleOptions As PromptDoubleOptions
        Dim msg As String = ""
        Select Case wichDimension
            Case Chair.WhichDimension.FeetLength
                msg = "Specify feet length ("
            Case Chair.WhichDimension.BodyHeigth
                msg = "Specify body heigth ("
            Case Chair.WhichDimension.BodyWidth
                msg = "Specify body width ("
        End Select
        ' The message ends with the model unit in parentheses, for example "Specify body width ("
        ' followed by the unit and ")".
        myPromptDoubleOptions = New PromptDoubleOptions(vbCr & msg & Options.Current.Units.ModelUnit.ToString & ")")
        myPromptDoubleOptions.AllowZero = False
        myPromptDoubleOptions.AllowNegative = False

        ' set default value
        Dim defaultValue_mm As Double
        ' The stored mm value; the conversion below turns it into model units. A dimension not
        ' listed leaves both the message text and the default at 0.
        Select Case wichDimension
            Case Chair.WhichDimension.FeetLength
                defaultValue_mm = Last.ChairFeetLength_mm
            Case Chair.WhichDimension.BodyHeigth
                defaultValue_mm = Last.ChairBodyHeigth_mm
            Case Chair.WhichDimension.BodyWidth
                defaultValue_mm = Last.ChairBodyWidth_mm
        End Select
        ' For example, a stored ChairFeetLength_mm of 150 is offered as 0.15 when the model unit
        ' is meters.
        myPromptDoubleOptions.DefaultValue = Units.Convert(defaultValue_mm, UnitsValue.Millimeters, Options.Current.Units.ModelUnit)

        ' first value check
        Dim result As PromptDoubleResult = ed.GetDouble(myPromptDoubleOptions)

        ' Only OK stores a value; the Select below mirrors the one that read the default.
        If result.Status = PromptStatus.OK Then
            Dim value As Double

            ' convert to mm
            value = Units.Convert(result.Value, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)

            Select Case wichDimension
                Case Chair.WhichDimension.FeetLength
                    Last.ChairFeetLength_mm = value
                Case Chair.WhichDimension.BodyHeigth
                    Last.ChairBodyHeigth_mm = value
                Case Chair.WhichDimension.BodyWidth
                    Last.ChairBodyWidth_mm = value
            End Select

        End If
        Return result

    End Function

    ''' <summary>
    ''' Get metric Point
    ''' </summary>
    ''' <param name="variableOption">If true, add keyword "Variable"</param>
    ''' <returns></returns>
    Public Shared Function GetInsertionPoint(ByVal variableOption As Boolean) As PromptPointResult
        ' Prompts for an insertion point. The Variable keyword and the trailing "or" are added
        ' together, because AutoCAD appends the keyword list after the message.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim msg As String
        If variableOption Then
            msg = "Specify insertion point or"
        Else
            msg = "Specify insertion point"
        End If

        Dim myPromptPointOptions As PromptPointOptions = New PromptPointOptions("" & vbCrLf & msg)

        If variableOption Then myPromptPointOptions.Keywords.Add("Variable")

        ' Enter returns status None instead of a point.
        myPromptPointOptions.AllowNone = True

        Return ed.GetPoint(myPromptPointOptions)

    End Function

    ''' <summary>
    ''' Returns a picked point relative to basePoint, with a rubber band, not an angle. Any angle
    ''' must be computed from the two points.
    ''' </summary>
    Public Shared Function GetRotation(ByVal basePoint As Point3d) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim myPromptPointOptions As PromptPointOptions
        myPromptPointOptions = New PromptPointOptions("" & vbCrLf & "Specify rotation")
        myPromptPointOptions.UseBasePoint = True
        myPromptPointOptions.BasePoint = basePoint
        myPromptPointOptions.AllowNone = True

        Return ed.GetPoint(myPromptPointOptions)
    End Function

    ''' <summary>
    ''' Set options for end point of prompt (Relative Cartesian Coordinate)
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetMyPromptPointOptions(ByVal basePoint As Point3d) As PromptPointOptions

        ' Builds end-point options with a rubber band from basePoint and Enter allowed;
        ' GetEndPoint takes these options.
        Dim result As PromptPointOptions

        result = New PromptPointOptions("" & vbCrLf & "Specify end point")
        result.UseBasePoint = True
        result.BasePoint = basePoint

        result.AllowNone = True

        Return result
    End Function

    ''' <summary>
    ''' Get end point for Barchair or Support
    ''' </summary>
    ''' <param name="myPromptPointOptions"></param>
    ''' <returns></returns>
    Public Shared Function GetEndPoint(ByVal myPromptPointOptions As PromptPointOptions) As PromptPointResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' Passes the caller's options to the editor unchanged.
        Return ed.GetPoint(myPromptPointOptions)

    End Function

    ''' <summary>
    ''' Select all AutoRebar entities
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function SelectAllAutorebarEntities(ByVal doc As Document, typeName As String, extendedDataAppName As String) As PromptSelectionResult


        ' Works on the given document, not necessarily the active one. SelectAll scans the whole
        ' drawing without asking the user.
        Dim ed As Editor
        ed = doc.Editor


        ' The selection filter limits the selection to entities of the given type
        ' that carry the given extended data application name.
        Dim acTypedValue(1) As TypedValue
        ' Group code 0 matches the DXF entity name, for example "LINE" or "LWPOLYLINE".
        acTypedValue(0) = New TypedValue(DxfCode.Start, typeName)
        ' Group code 1001 matches entities that carry extended data under this application name.
        ' The two entries are combined with an implicit AND.
        acTypedValue(1) = New TypedValue(DxfCode.ExtendedDataRegAppName, extendedDataAppName)

        Dim filterlist As SelectionFilter
        filterlist = New SelectionFilter(acTypedValue)

        ' When nothing matches, the status is not OK and Value has no selection set, which is why
        ' the counting methods check Status first.
        Return ed.SelectAll(filterlist)

    End Function

    ''' <summary>
    '''  Select all Marks for every "Variable" Rebar
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function SelectAllMarks(ByVal doc As Document) As PromptSelectionResult
        ' Marks are LINE entities tagged "AReb.Mark".
        Return SelectAllAutorebarEntities(doc, typeName:="LINE", extendedDataAppName:="AReb.Mark")
    End Function

    Public Shared Function SelectAllRebars(ByVal doc As Document) As PromptSelectionResult
        ' Rebars are LWPOLYLINE entities, the DXF name of the Polyline class that GetRebar
        ' accepts, tagged "AReb.Rebar".
        Return SelectAllAutorebarEntities(doc, typeName:="LWPOLYLINE", extendedDataAppName:="AReb.Rebar")
    End Function

    Public Shared Function CountRebars(ByVal doc As Document) As Integer
        Dim selection As PromptSelectionResult
        selection = SelectAllRebars(doc)
        ' The function name serves as the result variable. It stays 0 when the selection fails or
        ' finds nothing.
        CountRebars = 0
        If selection.Status = PromptStatus.OK Then
            ' Example: three tagged polylines in the drawing give a count of 3.
            CountRebars = selection.Value.Count
        End If
        Return CountRebars

    End Function

    Public Shared Function CountMarks(ByVal doc As Document) As Integer
        Dim selection As PromptSelectionResult
        selection = SelectAllMarks(doc)
        ' Same pattern as CountRebars, applied to the mark selection.
        CountMarks = 0
        If selection.Status = PromptStatus.OK Then
            CountMarks = selection.Value.Count
        End If
        Return CountMarks

    End Function


    ''' <summary>
    ''' Get Dimension
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function GetDimension() As PromptEntityResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim entopts As PromptEntityOptions
        entopts = New PromptEntityOptions(vbLf & "Select dimension:")
        entopts.SetRejectMessage(vbLf & "Select dimension:")
        ' Only these three dimension classes, matched exactly, are accepted. Any other pick
        ' repeats the prompt through the reject message.
        entopts.AddAllowedClass(GetType(RotatedDimension), True)
        entopts.AddAllowedClass(GetType(AlignedDimension), True)
        entopts.AddAllowedClass(GetType(ArcDimension), True)
        entopts.AllowNone = False
        entopts.AllowObjectOnLockedLayer = False


        ' There is no extended-data test here; the first accepted dimension, or a non-OK status,
        ' is returned.
        Return ed.GetEntity(entopts)
    End Function
    Public Shared Function GetMark() As PromptEntityResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim entopts As PromptEntityOptions
        entopts = New PromptEntityOptions(vbLf & "Select mark:")
        entopts.SetRejectMessage(vbLf & "Select mark:")
        ' Only Line entities can be picked, with re-prompting until the line passes
        ' ContainsMarkXData or the status is not OK.
        entopts.AddAllowedClass(GetType(Line), True)
        entopts.AllowNone = False
        entopts.AllowObjectOnLockedLayer = False

        Dim entres As PromptEntityResult
        While True
            entres = ed.GetEntity(entopts)
            If entres.Status <> PromptStatus.OK Then Exit While
            Dim myEnt As Line
            Using trans As Transaction = doc.TransactionManager.StartTransaction
                myEnt = CType(entres.ObjectId.GetObject(OpenMode.ForRead), Line)

                If XdataMark.ContainsMarkXData(myEnt) Then
                    Exit While
                End If
            End Using
        End While

        Return entres
    End Function


    ''' <summary>
    ''' The reverse of Get2ndRebar: re-prompts while the picked polyline does contain rebar extended
    ''' data, so only untagged polylines are returned.
    ''' </summary>
    Public Shared Function GetCleanPolyline() As PromptEntityResult
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim entopts As PromptEntityOptions
        entopts = New PromptEntityOptions(vbLf & "Select polyline:")
        entopts.SetRejectMessage(vbLf & "Select polyline:")
        entopts.AddAllowedClass(GetType(Polyline), True)
        entopts.AllowNone = False
        entopts.AllowObjectOnLockedLayer = False

        Dim entres As PromptEntityResult
        While True
            entres = ed.GetEntity(entopts)
            If entres.Status <> PromptStatus.OK Then Exit While
            Dim myEnt As Polyline
            Using trans As Transaction = doc.TransactionManager.StartTransaction
                myEnt = CType(entres.ObjectId.GetObject(OpenMode.ForRead), Polyline)

                ' A tagged polyline is refused silently and the prompt repeats.
                If Not XdataRebar.ContainsRebarXData(myEnt) Then
                    Exit While
                End If
            End Using
        End While

        Return entres

    End Function

    ''' <summary>
    ''' Select objects, so that just entities created by AutoRebar are selected.
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function SelectAutoRebarEntities(ByVal doc As Document) As Autodesk.AutoCAD.EditorInput.PromptSelectionResult

        ' Two entity type are allowed: Lines and Polylines.
        ' Each Polyline encapsulate a Rebar
        ' Each Line can encapsulate a Mark or a Call.

        Dim selectionOptions As New PromptSelectionOptions
        ' The user picks or windows freely; the filter silently drops every object that matches
        ' none of its groups.
        selectionOptions.MessageForAdding = "Select AutoRebar objects"
        Return doc.Editor.GetSelection(selectionOptions, AutoRebarSelectionFilter())

    End Function


    Public Shared Function AutoRebarSelectionFilter() As SelectionFilter
        ' Fourteen entries, indices 0 to 13: an OR wrapper around three AND groups of four entries
        ' each (open, type, app name, close). Adding a group means enlarging the array by four and
        ' moving the closing "OR>".
        Dim s(13) As TypedValue
        s(0) = New TypedValue(DxfCode.Operator, "<OR")

        ' Each AND group pairs one entity type with one application name, so a LINE tagged
        ' "AReb.Rebar" matches no group.
        s(1) = New TypedValue(DxfCode.Operator, "<AND")
        s(2) = New TypedValue(DxfCode.Start, "LWPOLYLINE")
        s(3) = New TypedValue(DxfCode.ExtendedDataRegAppName, "AReb.Rebar")
        s(4) = New TypedValue(DxfCode.Operator, "AND>")

        s(5) = New TypedValue(DxfCode.Operator, "<AND")
        s(6) = New TypedValue(DxfCode.Start, "LINE")
        s(7) = New TypedValue(DxfCode.ExtendedDataRegAppName, "AReb.Mark")
        s(8) = New TypedValue(DxfCode.Operator, "AND>")

        s(9) = New TypedValue(DxfCode.Operator, "<AND")
        s(10) = New TypedValue(DxfCode.Start, "LINE")
        s(11) = New TypedValue(DxfCode.ExtendedDataRegAppName, "AReb.Call")
        s(12) = New TypedValue(DxfCode.Operator, "AND>")
        s(13) = New TypedValue(DxfCode.Operator, "OR>")

        Return New SelectionFilter(s)

    End Function

    ''' <summary>
    ''' Get new scale from user
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetScale(ByVal doc As Document) As PromptDoubleResult
        ' The message has no leading line break, unlike the geometry prompts.
        Dim promptNewScale As PromptDoubleOptions = New PromptDoubleOptions("New scale")
        promptNewScale.AllowNegative = False
        promptNewScale.AllowZero = False

        ' The default comes from Options.Current.Scale. An OK answer is only returned here, not
        ' written back, so the caller decides what to do with it.
        promptNewScale.DefaultValue = Options.Current.Scale

        Return doc.Editor.GetDouble(promptNewScale)
    End Function

    Public Shared Function GetSpacing_mm(ByVal doc As Document) As PromptDoubleResult
        ' Uses the remembered millimeter spacing as the default.
        Return GetSpacing_mm(doc, Last.Spacing_mm)
    End Function

    ''' <summary>
    ''' Get spacing from user
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetSpacing_mm(ByVal doc As Document, ByVal default_mm As Double) As PromptDoubleResult
        Dim promptSpacing As PromptDoubleOptions = New PromptDoubleOptions("Spacing (" & Options.Current.Units.SpacingUnit.ToString & ")")


        promptSpacing.AllowNegative = False
        promptSpacing.AllowZero = False


        ' last value : stored in mm, shown in spacing unit/digits
        promptSpacing.DefaultValue = Math.Round(Units.Convert(default_mm, _
            UnitsValue.Millimeters, Options.Current.Units.SpacingUnit), Options.Current.Digits.SpacingDigits)

        ' Choosing this keyword returns status Keyword with no value and leaves Last.Spacing_mm
        ' unchanged. GetNumberOfBars offers "Spacing" the same way.
        promptSpacing.Keywords.Add("Number of bars")


        Dim promptSpacingResult As PromptDoubleResult = doc.Editor.GetDouble(promptSpacing)

        ' If OK, save value
        If promptSpacingResult.Status = PromptStatus.OK Then

            ' Convert value promptSpacingResult.Value in mm and save in Last.Spacing_mm
            Last.Spacing_mm = Units.Convert(promptSpacingResult.Value, Options.Current.Units.SpacingUnit, UnitsValue.Millimeters)
        End If

        Return promptSpacingResult

    End Function

    Public Shared Function GetNumberOfBars(ByVal doc As Document) As PromptIntegerResult
        ' Uses the remembered count as the default.
        Return GetNumberOfBars(doc, Last.NumberOfBars)
    End Function

    ''' <summary>
    ''' Get number of bars for row and shift of the last row
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns></returns>
    Public Shared Function GetNumberOfBars(ByVal doc As Document, ByVal defaultValue As Integer) As PromptIntegerResult

        Dim promptNumberOfBars As PromptIntegerOptions = New PromptIntegerOptions("Number of bars")


        promptNumberOfBars.AllowNegative = False
        ' Only whole numbers greater than zero are accepted; the editor re-asks for 0 or negative
        ' input.
        promptNumberOfBars.AllowZero = False


        promptNumberOfBars.DefaultValue = defaultValue


        ' Choosing Spacing returns status Keyword and stores nothing.
        promptNumberOfBars.Keywords.Add("Spacing")

        Dim num As PromptIntegerResult = doc.Editor.GetInteger(promptNumberOfBars)

        ' A count has no unit, so the value is stored as typed, with no conversion.
        If num.Status = PromptStatus.OK Then Last.NumberOfBars = num.Value

        Return num

    End Function


End Class
