' Stand-in for AutoCAD's managed API (Autodesk.AutoCAD.Runtime): wrappers, classes, exceptions, overrules, commands.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.Runtime

    Public Enum ErrorStatus
        NotApplicable = 2
        InvalidInput = 3
        NullObjectId = 16
        KeyNotFound = 22
        InvalidIndex = 24
        AlreadyInDb = 26
        InvalidExtents = 30
        WasErased = 78
        DuplicateRecordName = 93
        NotInDatabase = 123
        NoActiveTransactions = 227
    End Enum

    ''' <summary>AutoCAD's exception: the message is "eStatus" unless given.</summary>
    Public Class Exception
        Inherits System.Exception

        Public Sub New(errorStatus As ErrorStatus)
            MyBase.New("e" & errorStatus.ToString())
        End Sub
        ''' <summary>A message such as "eInvalidInput".</summary>
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    <Flags>
    Public Enum CommandFlags
        ''' <summary>
        ''' Only three flags exist here; AutoCAD's enumeration has many more, such as Transparent.
        ''' </summary>
        Modal = 0
        UsePickSet = 2
        Session = &H200000
    End Enum

    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute
        Public Sub New(globalName As String)
            Me.New(globalName, CommandFlags.Modal)
        End Sub
        Public Sub New(globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
            Me.Flags = flags
        End Sub
        Public ReadOnly Property GlobalName As String
        Public ReadOnly Property Flags As CommandFlags
    End Class

    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public MustInherit Class DisposableWrapper
        Implements IDisposable
        Private mDisposed As Boolean

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return mDisposed
            End Get
        End Property
        Public Sub Dispose() Implements IDisposable.Dispose
            If mDisposed Then Return
            Dispose(True)
            mDisposed = True
        End Sub
        Protected Overridable Sub Dispose(disposing As Boolean)
        End Sub

        ''' <summary>
        ''' Wrappers compare by reference here, while AutoCAD's compare the unmanaged objects they
        ''' wrap, so two wrappers of one native object are equal there but not here.
        ''' </summary>
        Public Shared Operator =(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return ReferenceEquals(a, b)
        End Operator
        Public Shared Operator <>(a As DisposableWrapper, b As DisposableWrapper) As Boolean
            Return Not ReferenceEquals(a, b)
        End Operator
    End Class

    Public MustInherit Class RXObject
        Inherits DisposableWrapper

        ''' <summary>The runtime class of a managed type (one instance per type).</summary>
        Public Shared Function GetClass(type As Type) As RXClass
            Return RXClass.Of(type)
        End Function
        Public Overridable Function Clone() As Object
            Return MemberwiseClone()
        End Function
    End Class

    Public NotInheritable Class RXClass
        Inherits RXObject
        Private Shared ReadOnly Classes As New Dictionary(Of Type, RXClass)
        Private Shared ReadOnly Names As New Dictionary(Of String, String()) From {
            {"RXObject", {"AcRxObject", ""}}, {"Drawable", {"AcGiDrawable", ""}}, {"DBObject", {"AcDbObject", ""}},
            {"Entity", {"AcDbEntity", ""}}, {"Curve", {"AcDbCurve", ""}}, {"Line", {"AcDbLine", "LINE"}},
            {"Polyline", {"AcDbPolyline", "LWPOLYLINE"}}, {"Circle", {"AcDbCircle", "CIRCLE"}}, {"DBPoint", {"AcDbPoint", "POINT"}},
            {"DBText", {"AcDbText", "TEXT"}}, {"AttributeReference", {"AcDbAttribute", "ATTRIB"}},
            {"AttributeDefinition", {"AcDbAttributeDefinition", "ATTDEF"}}, {"BlockReference", {"AcDbBlockReference", "INSERT"}},
            {"Dimension", {"AcDbDimension", "DIMENSION"}}, {"AlignedDimension", {"AcDbAlignedDimension", "DIMENSION"}},
            {"RotatedDimension", {"AcDbRotatedDimension", "DIMENSION"}}, {"ArcDimension", {"AcDbArcDimension", "ARC_DIMENSION"}},
            {"SymbolTable", {"AcDbSymbolTable", ""}}, {"SymbolTableRecord", {"AcDbSymbolTableRecord", ""}},
            {"BlockTable", {"AcDbBlockTable", "TABLE"}}, {"BlockTableRecord", {"AcDbBlockTableRecord", "BLOCK_RECORD"}},
            {"LayerTable", {"AcDbLayerTable", "TABLE"}}, {"LayerTableRecord", {"AcDbLayerTableRecord", "LAYER"}},
            {"LinetypeTable", {"AcDbLinetypeTable", "TABLE"}}, {"LinetypeTableRecord", {"AcDbLinetypeTableRecord", "LTYPE"}},
            {"TextStyleTable", {"AcDbTextStyleTable", "TABLE"}}, {"TextStyleTableRecord", {"AcDbTextStyleTableRecord", "STYLE"}},
            {"RegAppTable", {"AcDbRegAppTable", "TABLE"}}, {"RegAppTableRecord", {"AcDbRegAppTableRecord", "APPID"}}}
        Private ReadOnly mType As Type
        Private ReadOnly mName, mDxfName As String

        Private Sub New(type As Type)
            mType = type
            Dim known As String() = Nothing
            If type.Namespace IsNot Nothing AndAlso type.Namespace.StartsWith("Autodesk.AutoCAD") AndAlso Names.TryGetValue(type.Name, known) Then
                mName = known(0)
                mDxfName = known(1)
            Else
                mName = type.Name
                mDxfName = ""
            End If
        End Sub

        Friend Shared Function [Of](type As Type) As RXClass
            SyncLock Classes
                Dim cls As RXClass = Nothing
                If Not Classes.TryGetValue(type, cls) Then
                    cls = New RXClass(type)
                    Classes(type) = cls
                End If
                Return cls
            End SyncLock
        End Function

        Public ReadOnly Property Name As String
            Get
                Return mName
            End Get
        End Property
        Public ReadOnly Property DxfName As String
            Get
                Return mDxfName
            End Get
        End Property
        ''' <summary>The class of the base type; Nothing above RXObject.</summary>
        Public ReadOnly Property MyParent As RXClass
            Get
                If mType Is GetType(RXObject) OrElse mType.BaseType Is Nothing OrElse Not GetType(RXObject).IsAssignableFrom(mType.BaseType) Then Return Nothing
                Return [Of](mType.BaseType)
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return mName
        End Function
    End Class

    ''' <summary>
    ''' Overrules registered per RXClass. For an object, the applicable ones of a kind form a chain (its class first,
    ''' then its base classes; in each, registration order); the first runs, and a base method goes on to the next,
    ''' or to the object's own implementation at the end of the chain.
    ''' </summary>
    Public MustInherit Class Overrule
        Inherits RXObject
        Private Shared ReadOnly Registered As New Dictionary(Of RXClass, List(Of Overrule))
        Private mXDataFilter As String

        Public Shared Property Overruling As Boolean

        Protected Sub New()
        End Sub

        Public Shared Sub AddOverrule(targetClass As RXClass, overrule As Overrule, addAtLast As Boolean)
            Dim list As List(Of Overrule) = Nothing
            If Not Registered.TryGetValue(targetClass, list) Then
                list = New List(Of Overrule)
                Registered(targetClass) = list
            End If
            If addAtLast Then list.Add(overrule) Else list.Insert(0, overrule)
        End Sub

        ''' <summary>Applies only to objects holding xdata of this application.</summary>
        Public Sub SetXDataFilter(regappName As String)
            mXDataFilter = regappName
        End Sub

        ''' <summary>Whether an overrule of this type (or a derived one) applies to the subject now.</summary>
        Public Shared Function HasOverrule(subject As RXObject, overruleType As Type) As Boolean
            Return Chain(Of Overrule)(subject).Any(Function(o) overruleType.IsInstanceOfType(o))
        End Function

        ''' <summary>
        ''' Only the xdata filter decides here; AutoCAD also offers id, extension-dictionary and
        ''' custom filters, the last through an overridable IsApplicable.
        ''' </summary>
        Friend Function AppliesTo(subject As RXObject) As Boolean
            If mXDataFilter Is Nothing Then Return True
            Dim obj = TryCast(subject, DBObject)
            Return obj IsNot Nothing AndAlso obj.HasXData(mXDataFilter)
        End Function

        Friend Shared Function Chain(Of T As Overrule)(subject As RXObject) As List(Of T)
            Dim result As New List(Of T)
            If Not Overruling OrElse subject Is Nothing Then Return result
            Dim cls = RXObject.GetClass(subject.GetType())
            While cls IsNot Nothing
                Dim list As List(Of Overrule) = Nothing
                If Registered.TryGetValue(cls, list) Then
                    For Each o In list.ToArray()
                        Dim typed = TryCast(o, T)
                        If typed IsNot Nothing AndAlso Not result.Contains(typed) AndAlso o.AppliesTo(subject) Then result.Add(typed)
                    Next
                End If
                cls = cls.MyParent
            End While
            Return result
        End Function

        Friend Shared Function First(Of T As Overrule)(subject As RXObject) As T
            Return Chain(Of T)(subject).FirstOrDefault()
        End Function

        ''' <summary>The overrule after current in the subject's chain, or Nothing (current is last or not in it).</summary>
        Friend Shared Function [Next](Of T As Overrule)(current As Overrule, subject As RXObject) As T
            Dim list = Chain(Of T)(subject)
            Dim i = list.IndexOf(TryCast(current, T))
            If i < 0 OrElse i + 1 >= list.Count Then Return Nothing
            Return list(i + 1)
        End Function
    End Class

    ''' <summary>Conversion factors between drawing units (the linear ones the plug-in uses).</summary>
    Public NotInheritable Class UnitsConverter
        Public Shared Function GetConversionFactor(fromUnits As DatabaseServices.UnitsValue, toUnits As DatabaseServices.UnitsValue) As Double
            Return MillimetersPer(fromUnits) / MillimetersPer(toUnits)
        End Function

        Private Shared Function MillimetersPer(unit As DatabaseServices.UnitsValue) As Double
            Select Case unit
                Case DatabaseServices.UnitsValue.Inches : Return 25.4
                Case DatabaseServices.UnitsValue.Feet : Return 304.8
                Case DatabaseServices.UnitsValue.Millimeters : Return 1
                Case DatabaseServices.UnitsValue.Centimeters : Return 10
                Case DatabaseServices.UnitsValue.Meters : Return 1000
                ' Any unit not listed, such as yards or miles, counts as one millimetre here,
                ' while AutoCAD converts it by its real length.
                Case Else : Return 1
            End Select
        End Function
    End Class

End Namespace
