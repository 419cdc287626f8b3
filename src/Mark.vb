' Models a rebar mark: a number, bar count, diameter, start and end lengths and notes placed along
' a line from a start point to an end point. It works in one of two modes fixed at construction. A
' non-overruling mark rebuilds a set of in-memory drawing objects through SetMe whenever a
' displayed value changes, and DrawMe adds them to a block table record. An overruling mark draws
' only a Line that carries the mark's data as xdata and links that line back to its rebar or
' rebars. GetMark and TryToGetMarkFromHandle rebuild a Mark from such a line, and the shared
' helpers list mark numbers, find a free number and add linked handles to marks and dimensions.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports zalranex.AutoRebarX


Public Class Mark
    Implements IDisposable

    Private mDatabase As Database


    'Mark
    'Rebar
    Private mMarkNumber As Int32
    Private mDimensionHandle As Handle
    Private mNumberOfBars As Int32
    Private mDiameter_mm As Double

    'Start and end length are different for variable-length rebars
    Private mStartLength_mm As Double
    ''' <summary>
    ''' Only meaningful when mIsVariable is True. For a variable mark linked to rebars it is read
    ''' from the second rebar.
    ''' </summary>
    Private mEndLength_mm As Double
    Private mNotes As String

    ''' <summary>
    ''' Objects built by SetMe for a non-overruling mark. The mark owns them: SetMe disposes them
    ''' before each rebuild and Dispose releases them at the end.
    ''' </summary>
    Private mDBobjects As DBObjectCollection
    Private mStartPoint As Point3d
    Private mEndPoint As Point3d
    Private mScale As Double
    Private mLineId As ObjectId

    Private mIsConnectedToRebar As Boolean
    ''' <summary>
    ''' The single rebar of a fixed mark, or the first rebar of a variable one. mRebarHandle2 is set
    ''' only by the two-rebar constructor.
    ''' </summary>
    Private mRebarHandle1 As Handle
    Private mRebarHandle2 As Handle

    Private mcirclePolyline As Polyline

    Private mGroupData As GroupingData
    ''' <summary>
    ''' Set to False when a constructor rejects a negative input and exits early. Set to True at the
    ''' end of every SetMe run, in either mode.
    ''' </summary>
    Private mIsValid As Boolean
    Private mIsVariable As Boolean

    Private mMarkStrings As MarkStrings
    ''' <summary>
    ''' Created on first access. DrawMe copies these handles into the line's xdata.
    ''' </summary>
    Private m_linkedHandles As List(Of Handle)


    ''' <summary>
    ''' Chooses the drawing mode. When True, SetMe builds nothing and DrawMe writes only a line with
    ''' xdata.
    ''' </summary>
    Private mIsOverruling As Boolean 'Deste boolean não ser confundido

    Public ReadOnly Property Database As Database
        Get
            Return mDatabase
        End Get
    End Property


    ''' <summary>
    ''' Zero and negative values are ignored by the setter, although the constructors accept zero.
    ''' An accepted value rebuilds the mark objects.
    ''' </summary>
    Public Property MarkNumber As Integer
        Get
            Return mMarkNumber
        End Get
        Set(ByVal MarkNumber As Integer)
            If MarkNumber > 0 Then
                mMarkNumber = MarkNumber
                SetMe()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Zero is accepted here, but no rebuild follows. The mark strings take their count from
    ''' GroupData.GetTotalNumber, not from this field.
    ''' </summary>
    Public Property NumberOfBars As Integer
        Get
            Return mNumberOfBars
        End Get
        Set(ByVal value As Integer)
            If value >= 0 Then
                mNumberOfBars = value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Negative values are ignored and zero is accepted. An accepted value rebuilds the objects,
    ''' and with them the mark circle offset, which depends on the diameter.
    ''' </summary>
    Public Property Diameter_mm() As Double
        Get
            Return mDiameter_mm
        End Get
        Set(ByVal Diameter_mm As Double)
            If Diameter_mm >= 0 Then
                mDiameter_mm = Diameter_mm
                SetMe()
            End If
        End Set
    End Property


    Public Property StartLength_mm As Double
        Get
            Return mStartLength_mm
        End Get
        Set(ByVal Length_mm As Double)
            If Length_mm >= 0 Then
                mStartLength_mm = Length_mm
                SetMe()
            End If
        End Set
    End Property

    Public Property EndLength_mm As Double
        Get
            Return mEndLength_mm
        End Get
        Set(ByVal Length_mm As Double)
            If Length_mm >= 0 Then
                mEndLength_mm = Length_mm
                SetMe()
            End If
        End Set
    End Property

    ''' <summary>
    ''' No check is made on the value. It goes unchanged into MarkStrings and the xdata description.
    ''' </summary>
    Public Property Notes As String
        Get
            Return mNotes
        End Get
        Set(ByVal Notes As String)
            mNotes = Notes
            SetMe()
        End Set
    End Property


    Public ReadOnly Property IsValid As Boolean
        Get
            Return mIsValid
        End Get
    End Property

    ''' <summary>
    ''' Switching this flag rebuilds the strings with whatever end length is already stored.
    ''' </summary>
    Public Property IsVariable As Boolean
        Get
            Return mIsVariable
        End Get
        Set(ByVal value As Boolean)
            mIsVariable = value
            SetMe()
        End Set
    End Property

    Public Property StartPoint As Point3d
        Get
            Return mStartPoint
        End Get
        Set(ByVal StartPoint As Point3d)
            mStartPoint = StartPoint
            SetMe()
        End Set
    End Property

    Public Property EndPoint As Point3d
        Get
            Return mEndPoint
        End Get
        Set(ByVal EndPoint As Point3d)
            mEndPoint = EndPoint
            SetMe()
        End Set
    End Property

    ''' <summary>
    ''' Created on first access, so SetMe and Dispose can iterate over it before anything has been
    ''' built.
    ''' </summary>
    Public ReadOnly Property DBObjects() As DBObjectCollection
        Get
            If mDBobjects Is Nothing Then mDBobjects = New DBObjectCollection
            Return mDBobjects
        End Get
    End Property

    ''' <summary>
    ''' Fixed by the constructor. It sizes the text height in SetMe and is stored in the xdata.
    ''' </summary>
    Public Property Scale As Double
        Get
            Return mScale
        End Get
        Set(value As Double)
        End Set
    End Property

    Public ReadOnly Property LineId As ObjectId
        Get
            Return mLineId
        End Get
    End Property

    Public ReadOnly Property RebarHandle1 As Handle
        Get
            Return mRebarHandle1
        End Get
    End Property

    Public ReadOnly Property RebarHandle2 As Handle
        Get
            Return mRebarHandle2
        End Get
    End Property

    Public ReadOnly Property CirclePolyline As Polyline
        Get
            Return mcirclePolyline
        End Get
    End Property

    Public ReadOnly Property GroupData As GroupingData
        Get
            Return mGroupData
        End Get
    End Property

    Public ReadOnly Property IsConnectedToRebar As Boolean
        Get
            Return mIsConnectedToRebar
        End Get
    End Property

    ''' <summary>
    ''' Read from GroupData, so it needs a constructor that got past validation.
    ''' </summary>
    Public ReadOnly Property IsConnectedToDimension As Boolean
        Get
            Return GroupData.IsConnectedToDimension
        End Get
    End Property


    Public ReadOnly Property MarkStrings As MarkStrings
        Get
            Return mMarkStrings
        End Get
    End Property

    Public ReadOnly Property LinkedHandles As List(Of Handle)
        Get
            If m_linkedHandles Is Nothing Then
                m_linkedHandles = New List(Of Handle)
            End If
            Return m_linkedHandles
        End Get
    End Property

    Public ReadOnly Property IsOverruling As Boolean
        Get
            Return mIsOverruling
        End Get
    End Property


    ''' <summary>
    ''' Fixed-length mark with an explicit diameter and length. On a negative input it sets the mark
    ''' invalid and exits before the database, group data or objects are set. The bar count always
    ''' comes from the group data, never from a parameter.
    ''' </summary>
    Friend Sub New(ByVal database As Database, ByVal MarkNumber As Integer, ByVal groupData As GroupingData,
                   ByVal diameter_mm As Double, ByVal length_mm As Double, ByVal description As String,
                   ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal scale As Double, ByVal isOverruling As Boolean)

        mIsVariable = False
        mIsConnectedToRebar = False
        mIsOverruling = isOverruling
        If MarkNumber < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If NumberOfBars < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If diameter_mm < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If length_mm < 0 Then
            mIsValid = False
            Exit Sub
        End If

        mDatabase = database

        mMarkNumber = MarkNumber
        mNumberOfBars = groupData.GetTotalNumber
        mDiameter_mm = diameter_mm
        mStartLength_mm = length_mm
        mNotes = description

        mStartPoint = startPoint
        mEndPoint = endPoint
        mScale = scale

        mGroupData = groupData
        mNumberOfBars = groupData.GetTotalNumber

        ' Builds the objects, or just sets the valid flag when overruling.
        SetMe()

    End Sub

    ''' <summary>
    ''' Variable-length mark. A negative value for either the start length or the end length rejects
    ''' it.
    ''' </summary>
    Friend Sub New(ByVal database As Database, ByVal MarkNumber As Integer, ByVal groupData As GroupingData,
                   ByVal diameter_mm As Double, ByVal startLength_mm As Double, ByVal endLength_mm As Double, ByVal description As String,
                   ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal scale As Double, ByVal isOverruling As Boolean)

        mIsVariable = True
        mIsConnectedToRebar = False
        mIsOverruling = isOverruling
        If MarkNumber < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If NumberOfBars < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If diameter_mm < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If startLength_mm < 0 Or
           endLength_mm < 0 Then
            mIsValid = False
            Exit Sub
        End If

        mDatabase = database

        mMarkNumber = MarkNumber
        mNumberOfBars = groupData.GetTotalNumber
        mDiameter_mm = diameter_mm
        mStartLength_mm = startLength_mm
        mEndLength_mm = endLength_mm
        mNotes = description

        mStartPoint = startPoint
        mEndPoint = endPoint
        mScale = scale

        mGroupData = groupData
        mNumberOfBars = groupData.GetTotalNumber
        SetMe()

    End Sub

    ''' <summary>
    ''' Fixed mark linked to one rebar. Diameter and length come from the rebar in model units and
    ''' are converted to millimetres. If the rebar cannot be found, both are zero and
    ''' GetErrorMessage adds a not-found message to the strings.
    ''' </summary>
    Friend Sub New(ByVal database As Database, ByVal MarkNumber As Integer, ByVal groupData As GroupingData,
                  ByVal rebarHandle As Handle, ByVal description As String,
                  ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal scale As Double, ByVal isOverruling As Boolean)


        mIsVariable = False
        mIsConnectedToRebar = True
        mIsOverruling = isOverruling
        If MarkNumber < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If NumberOfBars < 0 Then
            mIsValid = False
            Exit Sub
        End If

        mDatabase = database

        mMarkNumber = MarkNumber
        mNumberOfBars = groupData.GetTotalNumber
        mRebarHandle1 = rebarHandle
        mNotes = description

        mStartPoint = startPoint
        mEndPoint = endPoint
        mScale = scale

        mGroupData = groupData
        mNumberOfBars = groupData.GetTotalNumber

        '*** dados vindos do rebar
        Dim rebar As Rebar = Rebar.TryToGetRebarFromHandle(database, mRebarHandle1)
        If Not rebar Is Nothing Then
            mDiameter_mm = Units.Convert(rebar.Diameter_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            mDiameter_mm = Units.Convert(rebar.Diameter_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            mStartLength_mm = Units.Convert(rebar.Length_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            ' Only the converted numbers are kept, so the rebar object is released right away.
            rebar.Dispose()
        Else
            mDiameter_mm = 0
            mStartLength_mm = 0
        End If


        SetMe()
    End Sub

    ''' <summary>
    ''' Variable mark linked to two rebars. The diameter and start length come from the first rebar
    ''' and the end length from the second. A missing rebar only zeroes its own values.
    ''' </summary>
    Friend Sub New(ByVal database As Database, ByVal MarkNumber As Integer, ByVal groupData As GroupingData,
                   ByVal rebarHandle1 As Handle, ByVal rebarHandle2 As Handle,
                   ByVal description As String,
                   ByVal startPoint As Point3d, ByVal endPoint As Point3d, ByVal scale As Double, ByVal isOverruling As Boolean)

        mIsVariable = True
        mIsConnectedToRebar = True
        mIsOverruling = isOverruling
        If MarkNumber < 0 Then
            mIsValid = False
            Exit Sub
        End If
        If NumberOfBars < 0 Then
            mIsValid = False
            Exit Sub
        End If

        mDatabase = database


        mMarkNumber = MarkNumber
        mNumberOfBars = groupData.GetTotalNumber

        mRebarHandle1 = rebarHandle1
        mRebarHandle2 = rebarHandle2

        mNotes = description

        mStartPoint = startPoint
        mEndPoint = endPoint
        mScale = scale

        mGroupData = groupData
        mNumberOfBars = groupData.GetTotalNumber

        '*** dados vindos do rebar 1
        Dim rebar1 As Rebar = Rebar.TryToGetRebarFromHandle(database, rebarHandle1)
        If Not rebar1 Is Nothing Then
            mDiameter_mm = Units.Convert(rebar1.Diameter_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            mStartLength_mm = Units.Convert(rebar1.Length_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            rebar1.Dispose()
        Else
            mDiameter_mm = 0
            mStartLength_mm = 0
        End If

        '*** dados vindos do rebar 2
        Dim rebar2 As Rebar = Rebar.TryToGetRebarFromHandle(database, rebarHandle2)
        If Not rebar2 Is Nothing Then
            mEndLength_mm = Units.Convert(rebar2.Length_ud, Options.Current.Units.ModelUnit, UnitsValue.Millimeters)
            rebar2.Dispose()
        Else
            mEndLength_mm = 0
        End If

        SetMe()
    End Sub

    ''' <summary>
    ''' Rebuilds the strings and drawing objects from the current state. Every setter calls it, so
    ''' each change produces a fresh set.
    ''' </summary>
    Private Sub SetMe()
        ' An overruling mark draws only its line, so it builds no objects here.
        If IsOverruling = False Then
            Dim dbo As DBObject
            ' The collection owns the previous objects, so they are disposed before the list is
            ' cleared and refilled.
            For Each dbo In DBObjects
                dbo.Dispose()
            Next
            DBObjects.Clear()
            ' Each rebuild runs GetErrorMessage, which looks up the linked rebars and dimension
            ' again in the database.
            mMarkStrings = New MarkStrings(GroupData.n, GroupData.a, GroupData.b, Diameter_mm,
                                     GroupData.Spacing_ud, IsVariable, StartLength_mm,
                                      EndLength_mm, GroupData.GetTotalNumber,
                                      GroupData.Range_ud, Notes, GetErrorMessage)

            ' The unit direction from start to end, and a unit vector perpendicular to it.
            Dim directionVector As Vector3d = StartPoint.GetVectorTo(EndPoint).GetNormal()
            Dim sidewaysVector As Vector3d = directionVector.GetPerpendicularVector() 'It returns a unit vector
            ' The bar diameter converted from millimetres to model units.
            Dim diameter_ud As Double = Units.Convert(Diameter_mm, UnitsValue.Millimeters, Options.Current.Units.ModelUnit)

            ' The circle centre is half a bar diameter sideways from the start point, and the
            ' second point is that centre moved by the full start-to-end vector. For example,
            ' start (0,0,0), end (10,0,0) and a diameter of 20 model units give a perpendicular
            ' unit s. The centre is then start + 10·s, and the second point is centre + (10,0,0).
            Dim circleCenter As Point3d = StartPoint + 0.5 * diameter_ud * sidewaysVector
            Dim endMinusCen As Point3d = circleCenter + StartPoint.GetVectorTo(EndPoint)

            ' The strings are filtered by a default MarkDisplayOptions, which takes its settings
            ' from the current options. The text height is scaled by Scale.
            Dim markObjs As New MarkObjects(Database, MarkNumber.ToString, MarkStrings.GetStrings(New MarkDisplayOptions),
                                            Options.Current.Mark.TextHeight_ud(Scale), Styles.TextStyle.Id(Database), circleCenter, endMinusCen)

            For Each dbo In markObjs.DBObjects
                DBObjects.Add(dbo)
            Next

        End If
        ' Reached in both modes, so an overruling mark is also valid once constructed.
        mIsValid = True
    End Sub

    ''' <summary>
    ''' Returns an empty string when nothing is missing. Rebar errors come first; a lost dimension
    ''' adds a message that starts with a space. For example, a variable mark missing its second
    ''' rebar and its dimension gets the rebar message followed by " **ERROR: Dimension … NOT
    ''' FOUND**".
    ''' </summary>
    Private Function GetErrorMessage() As String
        Dim errorMsg As String = ""

        If IsConnectedToRebar Then
            If IsVariable = False Then
                ' Using works even when the lookup returns Nothing, because VB checks for Nothing
                ' before disposing.
                Using foundRebar As Rebar = Rebar.TryToGetRebarFromHandle(Database, mRebarHandle1)
                    If foundRebar Is Nothing Then
                        errorMsg = "**ERROR: Rebar " & mRebarHandle1.ToString() & " NOT FOUND**"
                    End If
                End Using
            Else
                Dim firstRebar As Rebar = Rebar.TryToGetRebarFromHandle(Database, RebarHandle1)
                Dim secondRebar As Rebar = Rebar.TryToGetRebarFromHandle(Database, RebarHandle2)
                ' Both rebars are checked, so the message names exactly the handles that are
                ' missing.
                If firstRebar Is Nothing And secondRebar Is Nothing Then
                    errorMsg = "**ERROR: Rebar " & RebarHandle1.ToString & " AND Rebar " & RebarHandle2.ToString & " NOT FOUND**"
                ElseIf firstRebar Is Nothing Then
                    errorMsg = "**ERROR: Rebar " & RebarHandle1.ToString & " NOT FOUND**"
                ElseIf secondRebar Is Nothing Then
                    errorMsg = "**ERROR: Rebar " & RebarHandle2.ToString & " NOT FOUND**"
                Else
                    errorMsg = ""
                End If
                ' The rebars are fetched only to be checked.
                firstRebar?.Dispose()
                secondRebar?.Dispose()
            End If
        End If

        If IsConnectedToDimension Then
            If GroupData.ConnectionLost Then
                errorMsg += " **ERROR: Dimension " & GroupData.DimensionHandle.ToString & " NOT FOUND**"
            End If
        End If

        Return errorMsg
    End Function

    ''' <summary>
    ''' Adds the mark to the named block table record. In overruling mode it adds only a line
    ''' carrying xdata and links that line to its rebars. In the other mode it adds the objects
    ''' already built by SetMe.
    ''' </summary>
    Public Sub DrawMe(ByVal blockTableRecordName As String)
        If Me.IsOverruling Then
            '*****************************************************************************************************
            'Here we should create only the line to overrule, the strings are drawn by MarkDrawableOverrule
            '*****************************************************************************************************
            XdataAutoRebar.RegisterAutoRebarXdataAppNames(Database)
            ' The line runs exactly from StartPoint to EndPoint. GetMark later reads these two
            ' points back from it.
            Dim markline As New Line(StartPoint, EndPoint)
            markline.LayerId = Layers.GetId(Database, Layers.Key.Mark)

            ' mLineId is set only on this path.
            mLineId = Utility.AddToBTR(Database, markline, blockTableRecordName)
            Dim xdataMark As New XdataMark
            xdataMark.MarkNumber = MarkNumber
            xdataMark.RebarHandle1 = RebarHandle1
            xdataMark.IsVariable = IsVariable
            xdataMark.RebarHandle2 = RebarHandle2
            xdataMark.Description = Notes
            xdataMark.Scale = Scale
            xdataMark.n = GroupData.n
            xdataMark.a = GroupData.a
            xdataMark.b = GroupData.b
            xdataMark.Spacing_ud = GroupData.Spacing_ud
            xdataMark.IsconnectedToDimension = GroupData.IsConnectedToDimension
            xdataMark.Extension_ud = GroupData.Range_ud
            xdataMark.DimensionHandle = GroupData.DimensionHandle

            For Each handle As Handle In LinkedHandles
                xdataMark.LinkedHandles.Add(handle)
            Next

            ' Xdata is written against the line's id, so the line has to be added to the database
            ' first.
            xdataMark.Write(Database, mLineId)

            If Me.IsConnectedToRebar Then
                ' The rebar records the mark line's handle, which exists once the line is in the
                ' database. A variable mark also links its second rebar.
                Rebar.TryAddLinkedHandleToRebar(Database, RebarHandle1, markline.Handle)
                If Me.IsVariable Then
                    Rebar.TryAddLinkedHandleToRebar(Database, RebarHandle2, markline.Handle)
                End If
            End If

        Else
            '*****************************************************************************************************
            'Here we should create all the objects
            '*****************************************************************************************************
            For Each dbObject As Entity In DBObjects
                ' Each item is cast to Entity, so DBObjects may contain only entities.
                dbObject.LayerId = Layers.GetId(Database, Layers.Key.MarkObjects)
            Next
            Utility.AddToBTR(Database, DBObjects, blockTableRecordName)
        End If
    End Sub

    ''' <summary>
    ''' Draws into the current space. ObjectId.GetObject needs this open transaction, and the
    ''' drawing runs inside it and is committed with it.
    ''' </summary>
    Public Sub DrawMe()
        Using transaction As Transaction = Database.TransactionManager.StartTransaction()
            Dim cs As BlockTableRecord = Database.CurrentSpaceId.GetObject(OpenMode.ForRead)
            DrawMe(cs.Name)
            transaction.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Rebuilds a mark from a line's xdata, or returns Nothing if the xdata cannot be read. The
    ''' points come from the line's geometry. The group data is tied to the stored dimension when
    ''' connected, and otherwise built from the stored extension. The result always uses a
    ''' rebar-linked constructor with overruling off, so its DBObjects are built and its diameter
    ''' and lengths are read from the rebars.
    ''' </summary>
    Public Shared Function GetMark(ByVal database As Database, ByVal lineWithXdata As Line) As Mark
        Dim xdm As New XdataMark
        If xdm.Read(lineWithXdata) = False Then
            Return Nothing
        End If

        Dim markNumber As Integer = xdm.MarkNumber
        Dim rebarHandle1 As Handle = xdm.RebarHandle1
        Dim isVariable As Boolean = xdm.IsVariable
        ' Left as the default Handle for a fixed mark.
        Dim rebarHandle2 As Handle
        If isVariable = True Then
            rebarHandle2 = xdm.RebarHandle2
        End If
        Dim description As String = xdm.Description
        Dim startPoint As Point3d = lineWithXdata.StartPoint
        Dim endPoint As Point3d = lineWithXdata.EndPoint
        Dim scale As Double = xdm.Scale

        Dim groupData As GroupingData
        If xdm.IsconnectedToDimension = True Then
            groupData = New GroupingData(xdm.n, xdm.a, xdm.b, xdm.Spacing_ud, xdm.DimensionHandle, database)
        Else
            groupData = New GroupingData(xdm.n, xdm.a, xdm.b, xdm.Spacing_ud, xdm.Extension_ud)
        End If

        If isVariable = True Then
            Return New Mark(database, markNumber, groupData, rebarHandle1, rebarHandle2, description,
                            startPoint, endPoint, scale, False)
        Else
            Return New Mark(database, markNumber, groupData, rebarHandle1, description,
                            startPoint, endPoint, scale, False)
        End If

    End Function

    ''' <summary>
    ''' Returns Nothing for an unknown handle, for an erased, null or invalid id, for an object that
    ''' is not a Line, and for a line without mark xdata. The read transaction is committed on each
    ''' path that opens it.
    ''' </summary>
    Public Shared Function TryToGetMarkFromHandle(ByVal myDatabase As Database,
                                            ByVal myHandle As Handle) As Mark
        Dim markId As ObjectId
        If myDatabase.TryGetObjectId(myHandle, markId) Then
            If markId.IsValid And Not markId.IsErased And Not markId.IsNull Then
                Using tr As Transaction = myDatabase.TransactionManager.StartTransaction
                    Dim obj As Object = markId.GetObject(OpenMode.ForRead)
                    If TypeOf obj Is Autodesk.AutoCAD.DatabaseServices.Line Then
                        Dim myMarkLine As Autodesk.AutoCAD.DatabaseServices.Line = obj
                        If XdataMark.ContainsMarkXData(myMarkLine) Then
                            Dim myMark As Mark = GetMark(myDatabase, myMarkLine)
                            tr.Commit()
                            Return myMark
                        Else
                            tr.Commit()
                            Return Nothing
                        End If
                    Else
                        tr.Commit()
                        Return Nothing
                    End If
                End Using
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Gets list of Mark numbers sorted.
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <returns>Returns a list with Mark numbers</returns>
    Public Shared Function GetListOfMarkNumbers(ByVal doc As Document) As List(Of Integer)
        ' The selection of every mark in the drawing. If it does not succeed, an empty list is
        ' returned.
        Dim res As PromptSelectionResult = EditorAutoRebar.SelectAllMarks(doc)
        Dim listOfNumbers As List(Of Integer)
        If res.Status = PromptStatus.OK Then
            listOfNumbers = New List(Of Integer)
            Dim ss As SelectionSet = res.Value
            Using tr As Transaction = doc.TransactionManager.StartTransaction
                For Each objid As ObjectId In ss.GetObjectIds()
                    ' Each selected object is treated as a Line that carries mark xdata.
                    Dim line As Line = objid.GetObject(OpenMode.ForRead)
                    Dim xdataMark As New XdataMark
                    xdataMark.Read(line)
                    listOfNumbers.Add(xdataMark.MarkNumber)
                Next
            End Using
            ' Ascending order. Duplicate numbers stay in the list.
            listOfNumbers.Sort()
        Else
            listOfNumbers = New List(Of Integer)
        End If
        Return listOfNumbers
    End Function

    ''' <summary>
    ''' Counts upward from startingNumber to the first number that no mark uses. With existing marks
    ''' {1, 2, 4}, a start of 1 gives 3 and a start of 4 gives 5.
    ''' </summary>
    Public Shared Function GetFreeMarkNumber(ByVal doc As Document, startingNumber As Integer) As Integer
        'Get number of selected marks.
        Dim listOfNumbers As List(Of Integer) = GetListOfMarkNumbers(doc)
        'Adjust newNumber to a value that does not exists
        Dim newNumber As Int32 = startingNumber
        Do While listOfNumbers.Contains(newNumber)
            newNumber += 1
        Loop
        Return newNumber
    End Function

    ''' <summary>
    ''' Reads the mark line's xdata, appends the handle and writes the xdata back. It returns True
    ''' only when the handle resolves to a Line with mark xdata.
    ''' </summary>
    Public Shared Function TryAddLinkedHandleToMark(ByVal db As Database, ByVal markHandle As Handle, ByVal objectToLinkHandle As Handle) As Boolean
        Dim markId As ObjectId
        If db.TryGetObjectId(markHandle, markId) Then
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim obj As DBObject = markId.GetObject(OpenMode.ForRead)
                If TypeOf obj Is Autodesk.AutoCAD.DatabaseServices.Line Then
                    Dim markLine As Autodesk.AutoCAD.DatabaseServices.Line = obj
                    If XdataMark.ContainsMarkXData(markLine) Then
                        Dim xdm As New XdataMark
                        xdm.Read(markLine)
                        xdm.LinkedHandles.Add(objectToLinkHandle)
                        xdm.Write(db, markLine.Id)
                        tr.Commit()
                        Return True
                    Else
                        tr.Commit()
                        Return False
                    End If
                Else
                    tr.Commit()
                    Return False
                End If
            End Using
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Adds the handle to the dimension's xdata only when it is not already there. It still returns
    ''' True in that case, without rewriting.
    ''' </summary>
    Public Shared Function TryAddLinkedHandleToDimension(ByVal db As Database, ByVal dimensionHandle As Handle, ByVal objectToLinkHandle As Handle) As Boolean
        Dim dimId As ObjectId
        If db.TryGetObjectId(dimensionHandle, dimId) Then
            ' For an erased or null id this If falls through, and the function returns its default
            ' value, False.
            If Not dimId.IsErased And Not dimId.IsNull Then
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim obj As DBObject = dimId.GetObject(OpenMode.ForRead)
                    If TypeOf obj Is Autodesk.AutoCAD.DatabaseServices.Dimension Then
                        Dim dimLine As Autodesk.AutoCAD.DatabaseServices.Dimension = obj
                        Dim xdd As New XdataDimension
                        xdd.Read(dimLine)
                        If xdd.LinkedHandles.Contains(objectToLinkHandle) = False Then
                            xdd.LinkedHandles.Add(objectToLinkHandle)
                            xdd.Write(db, dimLine.Id)
                        End If
                        tr.Commit()
                        Return True
                    Else
                        tr.Commit()
                        Return False
                    End If
                End Using
            End If
        Else
            Return False
        End If
    End Function

#Region "IDisposable"

    '' Flag to detect redundant calls
    Private disposedValue As Boolean

    ' Protected implementation of Dispose pattern.
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Disposes the built objects only on an explicit Dispose call. The flag is set afterwards,
        ' so any later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                ' Free any other managed objects here.
                For Each dbo As DBObject In Me.DBObjects
                    dbo.Dispose()
                Next
            End If

            ' Free any unmanaged objects here.

        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class

''' <summary>
''' Flags that choose which parts of the mark text are shown. SetMe passes them to
''' MarkStrings.GetStrings.
''' </summary>
Public Class MarkDisplayOptions
    Private _DisplayDiameter As Boolean
    Public Property DisplayDiameter As Boolean
        Get
            Return _DisplayDiameter
        End Get
        Set(value As Boolean)
            _DisplayDiameter = value
        End Set
    End Property

    Private _DisplayN As Boolean
    Public Property DisplayN() As Boolean
        Get
            Return _DisplayN
        End Get
        Set(value As Boolean)
            _DisplayN = value
        End Set
    End Property

    Private _DisplayL As Boolean
    Public Property DisplayL() As Boolean
        Get
            Return _DisplayL
        End Get
        Set(value As Boolean)
            _DisplayL = value
        End Set
    End Property

    Private _DisplayE As Boolean
    Public Property DisplayE() As Boolean
        Get
            Return _DisplayE
        End Get
        Set(value As Boolean)
            _DisplayE = value
        End Set
    End Property

    Private _DisplayNotes As Boolean
    Public Property DisplayNotes() As Boolean
        Get
            Return _DisplayNotes
        End Get
        Set(value As Boolean)
            _DisplayNotes = value
        End Set
    End Property


    ''' <summary>
    ''' The diameter and notes are always shown. The N, L and E flags follow the current mark
    ''' options.
    ''' </summary>
    Friend Sub New()
        DisplayDiameter = True
        DisplayN = Options.Current.Mark.DisplayN
        DisplayL = Options.Current.Mark.DisplayL
        DisplayE = Options.Current.Mark.DisplayE
        DisplayNotes = True
    End Sub
    ''' <summary>
    ''' Takes every flag from the given XdataCall.
    ''' </summary>
    Friend Sub New(xdc As XdataCall)
        DisplayDiameter = xdc.DisplayD
        DisplayN = xdc.DisplayN
        DisplayL = xdc.DisplayL
        DisplayE = xdc.DisplayE
        DisplayNotes = xdc.DisplayNotes
    End Sub
End Class
