' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.DatabaseServices): database, transactions, ids, xdata, tables, overrules.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Enum DxfCode
        [Operator] = -4
        Start = 0
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataReal = 1040
        ExtendedDataInteger32 = 1071
    End Enum

    Public Enum UnitsValue
        Inches = 1
        Feet = 2
        Millimeters = 4
        Centimeters = 5
        Meters = 6
    End Enum

    Public Enum AnnotativeStates
        [False] = 0
    End Enum

    Public Enum DuplicateRecordCloning
        Ignore = 1
        Replace = 2
    End Enum

    Public Enum DwgVersion
        Current = 33
    End Enum

    Public Enum FileOpenMode
        OpenForReadAndAllShare = 3
    End Enum

    Public Enum LineWeight
        ByLineWeightDefault = -3
    End Enum

    <Flags>
    Public Enum ObjectSnapModes
        ModeEnd = 1
        ModeMid = 2
        ModeCenter = 4
        ModeNode = 8
        ModeQuad = 16
        ModeIns = 64
        ModeNear = 512
    End Enum

    Public Structure Handle
        Private ReadOnly mValue As Long
        Public Sub New(value As Long)
            mValue = value
        End Sub
        Public ReadOnly Property Value As Long
            Get
                Return mValue
            End Get
        End Property
        ''' <summary>Uppercase hexadecimal, no prefix.</summary>
        Public Overrides Function ToString() As String
            Return mValue.ToString("X")
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is Handle AndAlso DirectCast(obj, Handle).mValue = mValue
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return mValue.GetHashCode()
        End Function
        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a.mValue = b.mValue
        End Operator
        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a.mValue <> b.mValue
        End Operator
    End Structure

    ''' <summary>Refers to a database object; Nothing inside is the null id.</summary>
    Public Structure ObjectId
        Private ReadOnly mObject As DBObject

        Friend Sub New(obj As DBObject)
            mObject = obj
        End Sub
        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Friend ReadOnly Property Target As DBObject
            Get
                Return mObject
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return mObject Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return mObject IsNot Nothing AndAlso mObject.IsErased
            End Get
        End Property
        ''' <summary>Not null and its object is in a database.</summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                Return mObject IsNot Nothing AndAlso mObject.Database IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return mObject?.Database
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return If(mObject Is Nothing, New Handle(0), mObject.Handle)
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                Return If(mObject Is Nothing, Nothing, RXObject.GetClass(mObject.GetType()))
            End Get
        End Property
        ''' <summary>Opens the object in the top transaction of its database (Runtime.Exception when there is none).</summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            If mObject Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If mObject.Database Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim top = mObject.Database.TransactionManager.TopTransaction
            If top Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Return top.GetObject(Me, mode, openErased)
        End Function
        ''' <summary>Opens the object outside any transaction; the caller closes it with Dispose.</summary>
        Public Function Open(mode As OpenMode) As DBObject
            If mObject Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            If mObject.IsErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            ' The mode is ignored and nothing records the object as open, so it can be opened for
            ' write any number of times. AutoCAD tracks the open state and throws when an object
            ' already open for write is opened again.
            Return mObject
        End Function
        Public Overrides Function Equals(obj As Object) As Boolean
            Return TypeOf obj Is ObjectId AndAlso ReferenceEquals(DirectCast(obj, ObjectId).mObject, mObject)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return If(mObject Is Nothing, 0, System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(mObject))
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return ReferenceEquals(a.mObject, b.mObject)
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return Not ReferenceEquals(a.mObject, b.mObject)
        End Operator
        ''' <summary>"(n)" with the handle's number; "(0)" for the null id.</summary>
        Public Overrides Function ToString() As String
            Return "(" & Handle.Value.ToString(CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public Structure TypedValue
        Private ReadOnly mTypeCode As Short
        Private ReadOnly mValue As Object
        Public Sub New(typeCode As Integer, value As Object)
            mTypeCode = CShort(typeCode)
            mValue = value
        End Sub
        Public ReadOnly Property TypeCode As Short
            Get
                Return mTypeCode
            End Get
        End Property
        Public ReadOnly Property Value As Object
            Get
                Return mValue
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & mTypeCode & "," & Convert.ToString(mValue, CultureInfo.InvariantCulture) & ")"
        End Function
    End Structure

    Public NotInheritable Class ResultBuffer
        Inherits DisposableWrapper
        Implements IEnumerable
        Private ReadOnly mValues As New List(Of TypedValue)

        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then mValues.AddRange(values)
        End Sub
        Public Function AsArray() As TypedValue()
            Return mValues.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mValues.ToArray().GetEnumerator()
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join(",", mValues) & ")"
        End Function
    End Class

    ''' <summary>Enumerates a list by index, so items added while enumerating are visited too.</summary>
    Friend Class IndexEnumerator(Of T)
        Implements IEnumerator
        Private ReadOnly mList As List(Of T)
        Private mIndex As Integer = -1
        Public Sub New(list As List(Of T))
            mList = list
        End Sub
        Public ReadOnly Property Current As Object Implements IEnumerator.Current
            Get
                Return mList(mIndex)
            End Get
        End Property
        Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
            mIndex += 1
            Return mIndex < mList.Count
        End Function
        Public Sub Reset() Implements IEnumerator.Reset
            mIndex = -1
        End Sub
    End Class

    ''' <summary>The list behind DBObjectCollection and ObjectIdCollection.</summary>
    Public MustInherit Class ItemCollection(Of T)
        Inherits DisposableWrapper
        Implements IEnumerable
        Protected ReadOnly mItems As New List(Of T)

        Public Function Add(value As T) As Integer
            mItems.Add(value)
            Return mItems.Count - 1
        End Function
        Public Sub Clear()
            mItems.Clear()
        End Sub
        Public Function Contains(value As T) As Boolean
            Return mItems.Contains(value)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return mItems(index)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New IndexEnumerator(Of T)(mItems)
        End Function
    End Class

    Public Class DBObjectCollection
        Inherits ItemCollection(Of DBObject)
    End Class

    Public Class ObjectIdCollection
        Inherits ItemCollection(Of ObjectId)
    End Class

    Public Structure IdPair
        Public Sub New(key As ObjectId, value As ObjectId)
            Me.Key = key
            Me.Value = value
        End Sub
        Public ReadOnly Property Key As ObjectId
        Public ReadOnly Property Value As ObjectId
    End Structure

    Public Class IdMapping
        Inherits DisposableWrapper
        Implements IEnumerable
        Private ReadOnly mPairs As New List(Of IdPair)

        ''' <summary>Adds a pair, replacing any pair with the same key.</summary>
        Public Sub Add(pair As IdPair)
            mPairs.RemoveAll(Function(p) p.Key = pair.Key)
            mPairs.Add(pair)
        End Sub
        Default Public ReadOnly Property Item(key As ObjectId) As IdPair
            Get
                Dim pair As IdPair = Nothing
                If Not TryGet(key, pair) Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
                Return pair
            End Get
        End Property
        Friend Function TryGet(key As ObjectId, ByRef pair As IdPair) As Boolean
            For Each p In mPairs
                If p.Key = key Then
                    pair = p
                    Return True
                End If
            Next
            Return False
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mPairs.ToArray().GetEnumerator()
        End Function
    End Class

    Public Structure Extents3d
        Private mMin, mMax As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            mMin = min
            mMax = max
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return mMin
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return mMax
            End Get
        End Property
        Public Sub AddPoint(point As Point3d)
            mMin = New Point3d(Math.Min(mMin.X, point.X), Math.Min(mMin.Y, point.Y), Math.Min(mMin.Z, point.Z))
            mMax = New Point3d(Math.Max(mMax.X, point.X), Math.Max(mMax.Y, point.Y), Math.Max(mMax.Z, point.Z))
        End Sub
        Public Sub AddExtents(src As Extents3d)
            AddPoint(src.mMin)
            AddPoint(src.mMax)
        End Sub
        ''' <summary>The box around points; Runtime.Exception (eInvalidExtents) when there are none.</summary>
        Friend Shared Function Around(points As IEnumerable(Of Point3d)) As Extents3d
            Dim list = points.ToList()
            If list.Count = 0 Then Throw New Runtime.Exception(ErrorStatus.InvalidExtents)
            Dim e As New Extents3d(list(0), list(0))
            For Each p In list
                e.AddPoint(p)
            Next
            Return e
        End Function
        Public Overrides Function ToString() As String
            Return "(" & mMin.ToString() & "," & mMax.ToString() & ")"
        End Function
    End Structure

    Public Class ObjectEventArgs
        Inherits EventArgs
        Public Sub New(dbObject As DBObject)
            Me.DBObject = dbObject
        End Sub
        Public ReadOnly Property DBObject As DBObject
    End Class

    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)

    Public MustInherit Class HostApplicationServices
        Inherits RXObject
        Public Shared Property WorkingDatabase As Database
    End Class

    ''' <summary>An object of a database. Its whole state lies in the fields of DBObject and its subclasses.</summary>
    Public MustInherit Class DBObject
        Inherits Drawable
        Private Shared ReadOnly StateFieldCache As New Dictionary(Of Type, FieldInfo())
        Private mDatabase As Database
        Private mOwner As DBObject
        Private mHandle As Handle
        Private mErased As Boolean
        Private mXData As New List(Of TypedValue)

        Public ReadOnly Property Database As Database
            Get
                Return mDatabase
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return If(mDatabase Is Nothing, ObjectId.Null, New ObjectId(Me))
            End Get
        End Property
        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return Id
            End Get
        End Property
        Friend ReadOnly Property Owner As DBObject
            Get
                Return mOwner
            End Get
        End Property
        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return If(mOwner Is Nothing, ObjectId.Null, mOwner.Id)
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return mHandle
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return mErased
            End Get
        End Property

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Sub [Erase](erasing As Boolean)
            ' Sets the flag whether or not the object was opened for write, whereas AutoCAD throws
            ' eNotOpenForWrite for an object that is not open for write.
            mErased = erasing
        End Sub

        ''' <summary>Opens the object for write in its database's top transaction.</summary>
        Public Sub UpgradeOpen()
            mDatabase?.TransactionManager.TopTransaction?.Opened(Me, OpenMode.ForWrite)
        End Sub

        ''' <summary>All xdata groups (Nothing when none). Setting replaces the groups of the applications named in the buffer; a group holding only its 1001 entry removes that application's xdata.</summary>
        Public Property XData As ResultBuffer
            Get
                If mXData.Count = 0 Then Return Nothing
                Return New ResultBuffer(mXData.ToArray())
            End Get
            Set(value As ResultBuffer)
                ' Nothing checks that each application name is registered in the RegAppTable,
                ' whereas AutoCAD throws eRegappIdNotFound for an unregistered name.
                If value Is Nothing Then Return
                For Each group In Groups(value.AsArray())
                    Dim app = CStr(group(0).Value)
                    Dim existing = Groups(mXData.ToArray())
                    Dim at = existing.FindIndex(Function(g) SameApp(g, app))
                    If at >= 0 Then existing.RemoveAt(at) Else at = existing.Count
                    If group.Count > 1 Then existing.Insert(at, group.Select(Function(tv) Normalized(tv)).ToList())
                    mXData = existing.SelectMany(Function(g) g).ToList()
                Next
            End Set
        End Property
        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            Dim group = Groups(mXData.ToArray()).FirstOrDefault(Function(g) SameApp(g, applicationName))
            Return If(group Is Nothing, Nothing, New ResultBuffer(group.ToArray()))
        End Function
        Friend Function HasXData(applicationName As String) As Boolean
            Return mXData.Any(Function(tv) tv.TypeCode = DxfCode.ExtendedDataRegAppName AndAlso String.Equals(CStr(tv.Value), applicationName, StringComparison.OrdinalIgnoreCase))
        End Function
        Private Shared Function SameApp(group As List(Of TypedValue), app As String) As Boolean
            Return String.Equals(CStr(group(0).Value), app, StringComparison.OrdinalIgnoreCase)
        End Function
        ''' <summary>Splits xdata into groups, each starting with its 1001 entry (anything before the first is dropped).</summary>
        Private Shared Function Groups(values As TypedValue()) As List(Of List(Of TypedValue))
            Dim result As New List(Of List(Of TypedValue))
            For Each tv In values
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                    result.Add(New List(Of TypedValue) From {New TypedValue(DxfCode.ExtendedDataRegAppName, CStr(tv.Value))})
                ElseIf result.Count > 0 Then
                    result(result.Count - 1).Add(tv)
                End If
            Next
            Return result
        End Function
        ''' <summary>Stores a value as AutoCAD does for its group code (strings, Int16, Int32, Double, Point3d).</summary>
        Private Shared Function Normalized(tv As TypedValue) As TypedValue
            Dim code As Integer = tv.TypeCode, v = tv.Value
            Try
                If code >= 1000 AndAlso code <= 1009 AndAlso code <> 1004 Then
                    v = Convert.ToString(v, CultureInfo.InvariantCulture)
                ElseIf code >= 1010 AndAlso code <= 1013 AndAlso TypeOf v Is Double() Then
                    v = New Point3d(DirectCast(v, Double()))
                ElseIf code >= 1040 AndAlso code <= 1042 Then
                    v = Convert.ToDouble(v, CultureInfo.InvariantCulture)
                ElseIf code = 1070 Then
                    v = Convert.ToInt16(v, CultureInfo.InvariantCulture)
                ElseIf code = 1071 Then
                    v = Convert.ToInt32(v, CultureInfo.InvariantCulture)
                End If
            Catch ex As System.Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
            End Try
            Return New TypedValue(code, v)
        End Function

        ''' <summary>Deep clone through the first applicable ObjectOverrule, else the object's own.</summary>
        Public Function DeepClone(ownerObject As DBObject, idMap As IdMapping, isPrimary As Boolean) As DBObject
            Dim ov = Overrule.First(Of ObjectOverrule)(Me)
            If ov IsNot Nothing Then Return ov.DeepClone(Me, ownerObject, idMap, isPrimary)
            Return SubDeepClone(ownerObject, idMap, isPrimary)
        End Function
        ''' <summary>The object's own deep clone: a copy added to ownerObject and recorded in idMap.</summary>
        Protected Friend Overridable Function SubDeepClone(ownerObject As DBObject, idMap As IdMapping, isPrimary As Boolean) As DBObject
            Dim copy = DirectCast(Clone(), DBObject)
            ownerObject?.AddOwned(copy)
            idMap?.Add(New IdPair(Id, copy.Id))
            Return copy
        End Function

        ''' <summary>A copy that is in no database (owned objects such as attributes are not copied).</summary>
        Public Overrides Function Clone() As Object
            Dim copy = Snapshot()
            copy.mDatabase = Nothing
            copy.mOwner = Nothing
            copy.mHandle = New Handle(0)
            copy.mErased = False
            copy.ClearOwned()
            Return copy
        End Function

        ''' <summary>Adds an object this one owns (entity of a block, record of a table, attribute of a reference).</summary>
        Friend Overridable Sub AddOwned(obj As DBObject)
            Throw New Runtime.Exception(ErrorStatus.NotApplicable)
        End Sub
        Friend Overridable Sub RemoveOwned(obj As DBObject)
        End Sub
        Friend Overridable Sub ClearOwned()
        End Sub
        ''' <summary>Called once the object has been given to a database.</summary>
        Friend Overridable Sub OnAddedToDatabase()
        End Sub

        Friend Sub Attach(database As Database, owner As DBObject, handle As Handle)
            mDatabase = database
            mOwner = owner
            mHandle = handle
        End Sub
        Friend Sub Detach()
            mDatabase = Nothing
            mOwner = Nothing
            mHandle = New Handle(0)
        End Sub

        Private Shared Function StateFields(type As Type) As FieldInfo()
            SyncLock StateFieldCache
                Dim fields As FieldInfo() = Nothing
                If Not StateFieldCache.TryGetValue(type, fields) Then
                    Dim list As New List(Of FieldInfo)
                    Dim t = type
                    While t IsNot Nothing AndAlso GetType(DBObject).IsAssignableFrom(t)
                        list.AddRange(t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly))
                        t = t.BaseType
                    End While
                    fields = list.ToArray()
                    StateFieldCache(type) = fields
                End If
                Return fields
            End SyncLock
        End Function
        ''' <summary>A copy of the object's state; lists are copied so later changes do not reach it.</summary>
        Friend Function Snapshot() As DBObject
            Dim copy = DirectCast(MemberwiseClone(), DBObject)
            For Each f In StateFields(Me.GetType())
                Dim v = f.GetValue(copy)
                If v IsNot Nothing AndAlso v.GetType().IsGenericType AndAlso v.GetType().GetGenericTypeDefinition() Is GetType(List(Of )) Then
                    f.SetValue(copy, Activator.CreateInstance(v.GetType(), v))
                End If
            Next
            Return copy
        End Function
        Friend Sub RestoreFrom(snapshot As DBObject)
            For Each f In StateFields(Me.GetType())
                f.SetValue(Me, f.GetValue(snapshot))
            Next
        End Sub
    End Class

    Public Class Transaction
        Inherits DisposableWrapper
        Private ReadOnly mManager As TransactionManager
        Private mEnded As Boolean
        Friend ReadOnly Snapshots As New Dictionary(Of DBObject, DBObject)
        Friend ReadOnly Written As New List(Of DBObject)
        Friend ReadOnly Added As New HashSet(Of DBObject)

        Friend Sub New(manager As TransactionManager)
            mManager = manager
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            If id.IsNull Then Throw New Runtime.Exception(ErrorStatus.NullObjectId)
            Dim obj = id.Target
            If obj.Database Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If obj.IsErased AndAlso Not openErased Then Throw New Runtime.Exception(ErrorStatus.WasErased)
            ' Opening for write does not look at the entity's layer, whereas AutoCAD throws
            ' eOnLockedLayer when an entity on a locked layer is opened for write.
            Opened(obj, mode)
            Return obj
        End Function

        ''' <summary>Remembers the object's state at its first opening here; ForWrite marks it modified.</summary>
        Friend Sub Opened(obj As DBObject, mode As OpenMode)
            If mEnded Then Return
            If Not Added.Contains(obj) AndAlso Not Snapshots.ContainsKey(obj) Then Snapshots(obj) = obj.Snapshot()
            If mode = OpenMode.ForWrite AndAlso Not Written.Contains(obj) Then Written.Add(obj)
        End Sub

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add AndAlso obj.Database IsNot Nothing AndAlso Not Snapshots.ContainsKey(obj) Then Added.Add(obj)
        End Sub

        Public Sub Commit()
            mManager.EndTransaction(Me, True)
        End Sub
        Protected Overrides Sub Dispose(disposing As Boolean)
            If Not mEnded Then mManager.EndTransaction(Me, False)
        End Sub

        Friend Sub MarkEnded()
            mEnded = True
        End Sub
        ''' <summary>Takes over a committed inner transaction's records.</summary>
        Friend Sub Absorb(inner As Transaction)
            For Each kv In inner.Snapshots
                If Not Snapshots.ContainsKey(kv.Key) AndAlso Not Added.Contains(kv.Key) Then Snapshots(kv.Key) = kv.Value
            Next
            For Each obj In inner.Written
                If Not Written.Contains(obj) Then Written.Add(obj)
            Next
            Added.UnionWith(inner.Added)
        End Sub
        ''' <summary>Restores the objects opened here and removes the ones added here.</summary>
        Friend Sub Undo()
            For Each kv In Snapshots
                kv.Key.RestoreFrom(kv.Value)
            Next
            For Each obj In Added
                obj.Database?.RemoveObject(obj)
            Next
        End Sub
    End Class

    Public Class TransactionManager
        Inherits RXObject
        Private ReadOnly mDatabase As Database
        Private ReadOnly mStack As New List(Of Transaction)

        Friend Sub New(database As Database)
            mDatabase = database
        End Sub

        Public Function StartTransaction() As Transaction
            Dim tr As New Transaction(Me)
            mStack.Add(tr)
            Return tr
        End Function
        Public ReadOnly Property TopTransaction As Transaction
            Get
                Return If(mStack.Count = 0, Nothing, mStack(mStack.Count - 1))
            End Get
        End Property
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Dim top = TopTransaction
            If top Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NoActiveTransactions)
            Return top.GetObject(id, mode)
        End Function

        ''' <summary>Ends a transaction (and any still open inside it, aborted). The outermost commit raises ObjectModified.</summary>
        Friend Sub EndTransaction(tr As Transaction, commit As Boolean)
            Dim i = mStack.IndexOf(tr)
            If i < 0 Then Return
            While mStack.Count > i + 1
                EndTransaction(mStack(mStack.Count - 1), False)
            End While
            mStack.RemoveAt(i)
            tr.MarkEnded()
            If Not commit Then
                tr.Undo()
            ElseIf mStack.Count > 0 Then
                mStack(mStack.Count - 1).Absorb(tr)
            Else
                ' Only objects opened for write through a transaction are reported, once each, at
                ' the outermost commit. Objects opened with ObjectId.Open are never reported,
                ' whereas AutoCAD also reports modified objects when they are closed outside a
                ' transaction.
                For Each obj In tr.Written
                    If Not tr.Added.Contains(obj) AndAlso obj.Database Is mDatabase Then mDatabase.OnObjectModified(obj)
                Next
            End If
        End Sub
    End Class

    Public Class Database
        Inherits RXObject
        Private ReadOnly mObjects As New Dictionary(Of Long, DBObject)
        Private mNextHandle As Long = 1
        Private ReadOnly mTransactionManager As ApplicationServices.TransactionManager
        Private ReadOnly mBlockTable As BlockTable
        Private ReadOnly mLayerTable As LayerTable
        Private ReadOnly mLinetypeTable As LinetypeTable
        Private ReadOnly mTextStyleTable As TextStyleTable
        Private ReadOnly mRegAppTable As RegAppTable

        Public Event ObjectModified As ObjectEventHandler

        ''' <summary>A drawing with its symbol tables: blocks *Model_Space and *Paper_Space, layer 0, linetypes ByBlock/ByLayer/Continuous, text style Standard, regapp ACAD.</summary>
        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            ' Both arguments are ignored and the default tables are always built. In AutoCAD,
            ' buildDefaultDrawing False gives an empty database to be filled by ReadDwgFile, and a
            ' default drawing also holds tables this one lacks, such as dimension styles, UCSs,
            ' views and viewports.
            mTransactionManager = New ApplicationServices.TransactionManager(Me)
            mBlockTable = New BlockTable()
            mLayerTable = New LayerTable()
            mTextStyleTable = New TextStyleTable()
            mLinetypeTable = New LinetypeTable()
            mRegAppTable = New RegAppTable()
            For Each table As SymbolTable In New SymbolTable() {mBlockTable, mLayerTable, mTextStyleTable, mLinetypeTable, mRegAppTable}
                AddObject(table, Nothing)
            Next
            mLinetypeTable.Add(New LinetypeTableRecord With {.Name = "ByBlock"})
            mLinetypeTable.Add(New LinetypeTableRecord With {.Name = "ByLayer"})
            Dim continuous = mLinetypeTable.Add(New LinetypeTableRecord With {.Name = "Continuous"})
            mLayerTable.Add(New LayerTableRecord With {.Name = "0", .LinetypeObjectId = continuous})
            mTextStyleTable.Add(New TextStyleTableRecord With {.Name = "Standard"})
            mRegAppTable.Add(New RegAppTableRecord With {.Name = "ACAD"})
            mBlockTable.Add(New BlockTableRecord With {.Name = BlockTableRecord.ModelSpace})
            mBlockTable.Add(New BlockTableRecord With {.Name = BlockTableRecord.PaperSpace})
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return mTransactionManager
            End Get
        End Property
        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return mBlockTable.Id
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return mLayerTable.Id
            End Get
        End Property
        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return mLinetypeTable.Id
            End Get
        End Property
        Public ReadOnly Property TextStyleTableId As ObjectId
            Get
                Return mTextStyleTable.Id
            End Get
        End Property
        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return mRegAppTable.Id
            End Get
        End Property
        ''' <summary>Model space (there are no layouts here).</summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Return mBlockTable(BlockTableRecord.ModelSpace)
            End Get
        End Property
        Private mClayer As ObjectId
        ''' <summary>The current layer (CLAYER): entities appended with no layer of their own take it. Layer 0 until set.</summary>
        Public Property Clayer As ObjectId
            Get
                Return If(mClayer.IsNull, mLayerTable("0"), mClayer)
            End Get
            Set(value As ObjectId)
                mClayer = value
            End Set
        End Property
        ''' <summary>The UCS X axis: the world X axis.</summary>
        Public ReadOnly Property Ucsxdir As Vector3d
            Get
                Return Vector3d.XAxis
            End Get
        End Property

        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            Dim obj As DBObject = Nothing
            If mObjects.TryGetValue(objHandle.Value, obj) Then
                id = obj.Id
                Return True
            End If
            id = ObjectId.Null
            Return False
        End Function

        Friend ReadOnly Property Objects As IEnumerable(Of DBObject)
            Get
                Return mObjects.Values.ToArray()
            End Get
        End Property
        Friend ReadOnly Property LayerTableInternal As LayerTable
            Get
                Return mLayerTable
            End Get
        End Property
        Friend ReadOnly Property LinetypeTableInternal As LinetypeTable
            Get
                Return mLinetypeTable
            End Get
        End Property
        Friend ReadOnly Property TextStyleTableInternal As TextStyleTable
            Get
                Return mTextStyleTable
            End Get
        End Property

        ''' <summary>Gives obj the next handle and records it as added in the top transaction.</summary>
        Friend Sub AddObject(obj As DBObject, owner As DBObject)
            If obj.Database IsNot Nothing Then Throw New Runtime.Exception(ErrorStatus.AlreadyInDb)
            Dim h As New Handle(mNextHandle)
            mNextHandle += 1
            obj.Attach(Me, owner, h)
            mObjects(h.Value) = obj
            mTransactionManager.TopTransaction?.Added.Add(obj)
            obj.OnAddedToDatabase()
        End Sub
        Friend Sub RemoveObject(obj As DBObject)
            If obj.Database IsNot Me Then Return
            obj.Owner?.RemoveOwned(obj)
            mObjects.Remove(obj.Handle.Value)
            obj.Detach()
        End Sub
        Friend Sub OnObjectModified(obj As DBObject)
            RaiseEvent ObjectModified(Me, New ObjectEventArgs(obj))
        End Sub

        ''' <summary>There is no DWG reader here: always throws a Runtime.Exception.</summary>
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            If Not File.Exists(fileName) Then Throw New Runtime.Exception("eFileNotFound: " & fileName)
            Throw New Runtime.Exception("The AutoCAD stand-in cannot read DWG files: " & fileName)
        End Sub

        ''' <summary>Writes a plain text listing of the drawing (there is no DWG writer here).</summary>
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            Using w As New StreamWriter(fileName)
                w.WriteLine("AutoCAD stand-in drawing listing")
                For Each btrId As ObjectId In mBlockTable
                    Dim btr = DirectCast(btrId.Target, BlockTableRecord)
                    w.WriteLine("BLOCK " & btr.Name)
                    For Each entId As ObjectId In btr
                        Dim ent = DirectCast(entId.Target, Entity)
                        w.WriteLine("  " & ent.Handle.ToString() & " " & RXObject.GetClass(ent.GetType()).DxfName & " layer=" & ent.Layer)
                    Next
                Next
            End Using
        End Sub

        ''' <summary>Clones objects of this database into ownerId (through each object's DeepClone).</summary>
        Public Sub DeepCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, deferTranslation As Boolean)
            ' deferTranslation is ignored here, whereas in AutoCAD False makes the call translate
            ' references among the clones before it returns.
            Dim owner = id.Target
            For Each srcId As ObjectId In identifiers
                srcId.Target.DeepClone(owner, mapping, True)
            Next
        End Sub

        ''' <summary>Clones objects of another database into this one under id (a block table record, or a symbol table for records), with what they refer to.</summary>
        Public Sub WblockCloneObjects(identifiers As ObjectIdCollection, id As ObjectId, mapping As IdMapping, cloning As DuplicateRecordCloning, deferTranslation As Boolean)
            ' deferTranslation is ignored here, as in DeepCloneObjects.
            For Each srcId As ObjectId In identifiers
                CloneFrom(srcId.Target, id.Target, mapping, cloning, True)
            Next
        End Sub

        ''' <summary>Copies the model space of dataBase into a block definition blockName (redefined when it exists).</summary>
        Public Function Insert(blockName As String, dataBase As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim btr = TryCast(mBlockTable.Find(blockName), BlockTableRecord)
            If btr Is Nothing Then
                btr = New BlockTableRecord With {.Name = blockName}
                mBlockTable.Add(btr)
            Else
                For Each entId As ObjectId In btr
                    entId.Target.Erase()
                Next
            End If
            Dim map As New IdMapping()
            Dim source = DirectCast(dataBase.CurrentSpaceId.Target, BlockTableRecord)
            For Each entId As ObjectId In source
                CloneFrom(entId.Target, btr, map, DuplicateRecordCloning.Ignore, True)
            Next
            Return btr.Id
        End Function

        Private Function CloneFrom(src As DBObject, owner As DBObject, map As IdMapping, cloning As DuplicateRecordCloning, isPrimary As Boolean) As DBObject
            Dim known As IdPair = Nothing
            If map.TryGet(src.Id, known) Then Return known.Value.Target
            Dim record = TryCast(src, SymbolTableRecord)
            If record IsNot Nothing Then
                Dim table = TableFor(record)
                owner = table
                Dim existing = table.Find(record.Name)
                If existing IsNot Nothing Then
                    map.Add(New IdPair(src.Id, existing.Id))
                    If cloning = DuplicateRecordCloning.Replace Then
                        If TypeOf existing Is BlockTableRecord Then
                            For Each entId As ObjectId In DirectCast(existing, BlockTableRecord)
                                entId.Target.Erase()
                            Next
                            CloneContents(src, existing, map, cloning)
                        Else
                            existing.AssignFrom(record)
                            TranslateReferences(existing, map, cloning)
                        End If
                    End If
                    Return existing
                End If
            End If
            Dim copy = DirectCast(src.Clone(), DBObject)
            TranslateReferences(copy, map, cloning)
            owner.AddOwned(copy)
            map.Add(New IdPair(src.Id, copy.Id))
            CloneContents(src, copy, map, cloning)
            Return copy
        End Function
        Private Sub CloneContents(src As DBObject, copy As DBObject, map As IdMapping, cloning As DuplicateRecordCloning)
            If TypeOf src Is BlockTableRecord Then
                For Each entId As ObjectId In DirectCast(src, BlockTableRecord)
                    CloneFrom(entId.Target, copy, map, cloning, False)
                Next
            ElseIf TypeOf src Is BlockReference Then
                For Each attId As ObjectId In DirectCast(src, BlockReference).AttributeCollection
                    CloneFrom(attId.Target, copy, map, cloning, False)
                Next
            End If
        End Sub
        ''' <summary>Points a copy's references to records of another database at records of this one (cloned when missing).</summary>
        Private Sub TranslateReferences(copy As DBObject, map As IdMapping, cloning As DuplicateRecordCloning)
            Dim ent = TryCast(copy, Entity)
            If ent IsNot Nothing AndAlso Foreign(ent.LayerId) Then ent.LayerId = CloneFrom(ent.LayerId.Target, Nothing, map, cloning, False).Id
            Dim text = TryCast(copy, DBText)
            If text IsNot Nothing AndAlso Foreign(text.TextStyleId) Then text.TextStyleId = CloneFrom(text.TextStyleId.Target, Nothing, map, cloning, False).Id
            Dim ref = TryCast(copy, BlockReference)
            If ref IsNot Nothing AndAlso Foreign(ref.BlockTableRecord) Then ref.BlockTableRecord = CloneFrom(ref.BlockTableRecord.Target, Nothing, map, cloning, False).Id
            Dim layer = TryCast(copy, LayerTableRecord)
            If layer IsNot Nothing AndAlso Foreign(layer.LinetypeObjectId) Then layer.LinetypeObjectId = CloneFrom(layer.LinetypeObjectId.Target, Nothing, map, cloning, False).Id
            Dim dimension = TryCast(copy, Dimension)
            ' A dimension style from another database is not cloned and the copy is left with the
            ' null id, whereas AutoCAD's wblock clone brings the style over.
            If dimension IsNot Nothing AndAlso Foreign(dimension.DimensionStyle) Then dimension.DimensionStyle = ObjectId.Null
        End Sub
        Private Function Foreign(id As ObjectId) As Boolean
            Return Not id.IsNull AndAlso id.Database IsNot Nothing AndAlso id.Database IsNot Me
        End Function
        Private Function TableFor(record As SymbolTableRecord) As SymbolTable
            If TypeOf record Is BlockTableRecord Then Return mBlockTable
            If TypeOf record Is LayerTableRecord Then Return mLayerTable
            If TypeOf record Is LinetypeTableRecord Then Return mLinetypeTable
            If TypeOf record Is TextStyleTableRecord Then Return mTextStyleTable
            Return mRegAppTable
        End Function
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable
        Private mRecords As New List(Of SymbolTableRecord)

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If Database Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            If Has(value.Name) Then Throw New Runtime.Exception(ErrorStatus.DuplicateRecordName)
            AddOwned(value)
            Return value.Id
        End Function
        ''' <summary>Whether a record of that name (any case) exists and is not erased.</summary>
        Public Function Has(key As String) As Boolean
            Return Find(key) IsNot Nothing
        End Function
        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim record = Find(key)
                If record Is Nothing Then Throw New Runtime.Exception(ErrorStatus.KeyNotFound)
                Return record.Id
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mRecords.Where(Function(r) Not r.IsErased).Select(Function(r) r.Id).ToArray().GetEnumerator()
        End Function

        Friend Function Find(name As String) As SymbolTableRecord
            Return mRecords.FirstOrDefault(Function(r) Not r.IsErased AndAlso String.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Friend Overrides Sub AddOwned(obj As DBObject)
            If Database IsNot Nothing Then Database.AddObject(obj, Me)
            mRecords.Add(DirectCast(obj, SymbolTableRecord))
        End Sub
        Friend Overrides Sub RemoveOwned(obj As DBObject)
            mRecords.Remove(TryCast(obj, SymbolTableRecord))
        End Sub
        Friend Overrides Sub ClearOwned()
            mRecords.Clear()
        End Sub
    End Class

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Public Property Name As String = ""

        ''' <summary>Takes another record's properties (not its identity, name or contents).</summary>
        Friend Overridable Sub AssignFrom(other As SymbolTableRecord)
        End Sub
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class LinetypeTable
        Inherits SymbolTable
    End Class

    Public Class TextStyleTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable
        Private mEntities As New List(Of Entity)

        Public Shared ReadOnly Property ModelSpace As String
            Get
                Return "*Model_Space"
            End Get
        End Property
        Public Shared ReadOnly Property PaperSpace As String
            Get
                Return "*Paper_Space"
            End Get
        End Property
        Public Property Origin As Point3d
        Public ReadOnly Property IsLayout As Boolean
            Get
                Return Name.Equals(ModelSpace, StringComparison.OrdinalIgnoreCase) OrElse Name.StartsWith(PaperSpace, StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public Function AppendEntity(entity As Entity) As ObjectId
            If Database Is Nothing Then Throw New Runtime.Exception(ErrorStatus.NotInDatabase)
            AddOwned(entity)
            Return entity.Id
        End Function
        ''' <summary>The ids of the entities that are not erased.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return mEntities.Where(Function(e) Not e.IsErased).Select(Function(e) e.Id).ToArray().GetEnumerator()
        End Function
        ''' <summary>References to this block (not erased); unless directOnly, also references to blocks that contain one.</summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim result As New ObjectIdCollection()
            If Database Is Nothing Then Return result
            Dim targets As New List(Of BlockTableRecord) From {Me}
            Dim i = 0
            While i < targets.Count
                For Each ref In Database.Objects.OfType(Of BlockReference)()
                    If Not ref.IsErased AndAlso ref.BlockTableRecord.Target Is targets(i) AndAlso Not result.Contains(ref.Id) Then
                        result.Add(ref.Id)
                        Dim container = TryCast(ref.Owner, BlockTableRecord)
                        If Not directOnly AndAlso container IsNot Nothing AndAlso Not container.IsLayout AndAlso Not targets.Contains(container) Then targets.Add(container)
                    End If
                Next
                i += 1
            End While
            Return result
        End Function
        ''' <summary>Anonymous blocks made from this dynamic block: there are none here.</summary>
        Public Function GetAnonymousBlockIds() As ObjectIdCollection
            Return New ObjectIdCollection()
        End Function

        Friend ReadOnly Property Entities As List(Of Entity)
            Get
                Return mEntities
            End Get
        End Property
        Friend Overrides Sub AddOwned(obj As DBObject)
            If Database IsNot Nothing Then Database.AddObject(obj, Me)
            mEntities.Add(DirectCast(obj, Entity))
        End Sub
        Friend Overrides Sub RemoveOwned(obj As DBObject)
            mEntities.Remove(TryCast(obj, Entity))
        End Sub
        Friend Overrides Sub ClearOwned()
            mEntities.Clear()
        End Sub
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Public Property Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
        Public Property LinetypeObjectId As ObjectId
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault

        Friend Overrides Sub OnAddedToDatabase()
            Dim continuous = Database.LinetypeTableInternal.Find("Continuous")
            If LinetypeObjectId.IsNull AndAlso continuous IsNot Nothing Then LinetypeObjectId = continuous.Id
        End Sub

        Friend Overrides Sub AssignFrom(other As SymbolTableRecord)
            Dim o = DirectCast(other, LayerTableRecord)
            Color = o.Color
            IsFrozen = o.IsFrozen
            IsLocked = o.IsLocked
            LinetypeObjectId = o.LinetypeObjectId
            LineWeight = o.LineWeight
        End Sub
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Private mFont As New FontDescriptor("", False, False, 0, 0)

        ''' <summary>Runtime.Exception (eInvalidInput) for a font without a typeface.</summary>
        Public Property Font As FontDescriptor
            Get
                Return mFont
            End Get
            Set(value As FontDescriptor)
                If String.IsNullOrWhiteSpace(value.TypeFace) Then Throw New Runtime.Exception(ErrorStatus.InvalidInput)
                mFont = value
            End Set
        End Property
        Public Property TextSize As Double
        Public Property Annotative As AnnotativeStates = AnnotativeStates.False

        Friend Overrides Sub AssignFrom(other As SymbolTableRecord)
            Dim o = DirectCast(other, TextStyleTableRecord)
            mFont = o.mFont
            TextSize = o.TextSize
            Annotative = o.Annotative
        End Sub
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public MustInherit Class ObjectOverrule
        Inherits Overrule

        ''' <summary>Goes on to the next applicable object overrule, or the object's own deep clone.</summary>
        Public Overridable Function DeepClone(dbObject As DBObject, ownerObject As DBObject, idMap As IdMapping, isPrimary As Boolean) As DBObject
            Dim nxt = Overrule.Next(Of ObjectOverrule)(Me, dbObject)
            If nxt IsNot Nothing Then Return nxt.DeepClone(dbObject, ownerObject, idMap, isPrimary)
            Return dbObject.SubDeepClone(ownerObject, idMap, isPrimary)
        End Function
    End Class

    Public MustInherit Class TransformOverrule
        Inherits Overrule

        ''' <summary>Goes on to the next applicable transform overrule, or the entity's own transform.</summary>
        Public Overridable Sub TransformBy(entity As Entity, transform As Matrix3d)
            Dim nxt = Overrule.Next(Of TransformOverrule)(Me, entity)
            If nxt IsNot Nothing Then nxt.TransformBy(entity, transform) Else entity.SubTransformBy(transform)
        End Sub
        ''' <summary>Goes on to the next applicable transform overrule, or the entity's own explode.</summary>
        Public Overridable Sub Explode(entity As Entity, entitySet As DBObjectCollection)
            Dim nxt = Overrule.Next(Of TransformOverrule)(Me, entity)
            If nxt IsNot Nothing Then nxt.Explode(entity, entitySet) Else entity.SubExplode(entitySet)
        End Sub
    End Class

    Public MustInherit Class OsnapOverrule
        Inherits Overrule

        Public Overridable Sub GetObjectSnapPoints(entity As Entity, snapMode As ObjectSnapModes, gsSelectionMark As IntPtr, pickPoint As Point3d, lastPoint As Point3d, viewTransform As Matrix3d, snapPoints As Point3dCollection, geometryIds As IntegerCollection)
            Dim nxt = Overrule.Next(Of OsnapOverrule)(Me, entity)
            If nxt IsNot Nothing Then
                nxt.GetObjectSnapPoints(entity, snapMode, gsSelectionMark, pickPoint, lastPoint, viewTransform, snapPoints, geometryIds)
            Else
                ' Only snapMode, pickPoint, lastPoint and snapPoints reach the entity, and
                ' gsSelectionMark, viewTransform and geometryIds are dropped, whereas AutoCAD
                ' passes every argument to the entity's own snap method.
                entity.SubGetObjectSnapPoints(snapMode, pickPoint, lastPoint, snapPoints)
            End If
        End Sub
        Public Overridable Sub GetObjectSnapPoints(entity As Entity, snapMode As ObjectSnapModes, gsSelectionMark As IntPtr, pickPoint As Point3d, lastPoint As Point3d, viewTransform As Matrix3d, snapPoints As Point3dCollection, geometryIds As IntegerCollection, insertionMat As Matrix3d)
            Dim nxt = Overrule.Next(Of OsnapOverrule)(Me, entity)
            If nxt IsNot Nothing Then
                nxt.GetObjectSnapPoints(entity, snapMode, gsSelectionMark, pickPoint, lastPoint, viewTransform, snapPoints, geometryIds, insertionMat)
            Else
                ' The same arguments are dropped here, and insertionMat is dropped as well.
                entity.SubGetObjectSnapPoints(snapMode, pickPoint, lastPoint, snapPoints)
            End If
        End Sub
    End Class

    Public MustInherit Class PropertiesOverrule
        Inherits Overrule

        ''' <summary>Goes on to the next applicable properties overrule, or the entity's own listing.</summary>
        Public Overridable Sub List(entity As Entity)
            Dim nxt = Overrule.Next(Of PropertiesOverrule)(Me, entity)
            If nxt IsNot Nothing Then nxt.List(entity) Else entity.SubList()
        End Sub
        Public Overridable Function GetClassID(dbObject As DBObject) As Guid
            Dim nxt = Overrule.Next(Of PropertiesOverrule)(Me, dbObject)
            ' With no further overrule this gives Guid.Empty, whereas AutoCAD returns the object's
            ' own class id.
            Return If(nxt Is Nothing, Guid.Empty, nxt.GetClassID(dbObject))
        End Function
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices

    ''' <summary>The transaction manager of a database, shared by its document.</summary>
    Public Class TransactionManager
        Inherits DatabaseServices.TransactionManager
        Friend Sub New(database As DatabaseServices.Database)
            MyBase.New(database)
        End Sub
    End Class

End Namespace
