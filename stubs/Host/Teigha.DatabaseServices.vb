' Stand-in of the CAD host's managed API (Teigha.DatabaseServices): a plain in-memory drawing database written
' for building and running the plug-in without the host; not the vendor's code. Objects live in a Database, are
' reached through ObjectIds and opened in Transactions; an aborted transaction puts opened objects back.
Imports System.Reflection
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
    End Enum

    Public Structure Handle
        Public ReadOnly Property Value As Long
        Public Sub New(value As Long)
            Me.Value = value
        End Sub
        Public Overrides Function ToString() As String
            Return Value.ToString("X")
        End Function
        Public Shared Operator =(a As Handle, b As Handle) As Boolean
            Return a.Value = b.Value
        End Operator
        Public Shared Operator <>(a As Handle, b As Handle) As Boolean
            Return a.Value <> b.Value
        End Operator
    End Structure

    ''' <summary>Reference to an object of a Database; Null when it refers to nothing.</summary>
    Public Structure ObjectId
        Friend ReadOnly Obj As DBObject

        Friend Sub New(o As DBObject)
            Obj = o
        End Sub

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId()
            End Get
        End Property
        Public ReadOnly Property IsNull As Boolean
            Get
                Return Obj Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsValid As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.pDb IsNot Nothing
            End Get
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return Obj IsNot Nothing AndAlso Obj.pErased
            End Get
        End Property
        Public ReadOnly Property IsEffectivelyErased As Boolean
            Get
                Dim o = Obj
                While o IsNot Nothing
                    If o.pErased Then Return True
                    o = o.pOwner
                End While
                Return False
            End Get
        End Property
        Public ReadOnly Property IsResident As Boolean
            Get
                Return IsValid
            End Get
        End Property
        Public ReadOnly Property ObjectClass As RXClass
            Get
                If Obj Is Nothing Then Return Nothing
                Return RXClass.GetClass(Obj.GetType())
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                If Obj Is Nothing Then Return New Handle(0)
                Return New Handle(Obj.pHandle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                If Obj Is Nothing Then Return Nothing
                Return Obj.pDb
            End Get
        End Property
        ''' <summary>Opens the object outside any transaction.</summary>
        Public Function Open(mode As OpenMode) As DBObject
            Return Transaction.OpenObject(Obj, mode, False, False, Nothing)
        End Function
        ''' <summary>Opens the object in the top transaction of its database.</summary>
        Public Function GetObject(mode As OpenMode) As DBObject
            Return GetObject(mode, False, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(mode, openErased, False)
        End Function
        Public Function GetObject(mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If Obj Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectId)
            Dim tr = Obj.pDb?.TransactionManager.TopTransaction
            If tr Is Nothing Then Return Transaction.OpenObject(Obj, mode, openErased, forceOpenOnLockedLayer, Nothing)
            Return tr.GetObject(Me, mode, openErased, forceOpenOnLockedLayer)
        End Function
        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj Is b.Obj
        End Operator
        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Obj IsNot b.Obj
        End Operator
        Public Overrides Function Equals(other As Object) As Boolean
            Return TypeOf other Is ObjectId AndAlso CType(other, ObjectId).Obj Is Obj
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(Obj)
        End Function
        Public Overrides Function ToString() As String
            If Obj Is Nothing Then Return "(0)"
            Return "(" & Obj.pHandle.ToString() & ")"
        End Function
    End Structure

    Public Class ObjectIdCollection
        Inherits System.Collections.ObjectModel.Collection(Of ObjectId)
        Public Sub New()
        End Sub
        Public Sub New(ids As ObjectId())
            For Each id In ids
                MyBase.Add(id)
            Next
        End Sub
        Public Shadows Function Add(value As ObjectId) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
        Public Sub Dispose()
        End Sub
    End Class

    Public Class DBObjectCollection
        Inherits System.Collections.ObjectModel.Collection(Of DBObject)
        Implements IDisposable
        Public Sub New()
        End Sub
        Public Shadows Function Add(value As DBObject) As Integer
            MyBase.Add(value)
            Return Count - 1
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Enum DxfCode
        Invalid = -9999
        XDictionary = -6
        PReactors = -5
        [Operator] = -4
        XDataStart = -3
        FirstEntityId = -2
        HeaderId = -2
        [End] = -1
        Start = 0
        Text = 1
        XRefPath = 1
        ShapeName = 2
        BlockName = 2
        AttributeTag = 2
        SymbolTableName = 2
        MlineStyleName = 2
        SymbolTableRecordName = 2
        AttributePrompt = 3
        DimStyleName = 3
        LinetypeProse = 3
        TextFontFile = 3
        Description = 3
        DimPostString = 3
        TextBigFontFile = 4
        DimensionAlternativePrefixSuffix = 4
        CLShapeName = 4
        SymbolTableRecordComments = 4
        Handle = 5
        DimensionBlock = 5
        LinetypeName = 6
        TextStyleName = 7
        LayerName = 8
        CLShapeText = 9
        XCoordinate = 10
        YCoordinate = 20
        ZCoordinate = 30
        Elevation = 38
        Thickness = 39
        Real = 40
        TxtSize = 40
        ViewportHeight = 40
        TxtStyleXScale = 41
        ViewWidth = 41
        ViewportAspect = 41
        TxtStylePSize = 42
        ViewLensLength = 42
        ViewFrontClip = 43
        ViewBackClip = 44
        ShapeXOffset = 44
        ShapeYOffset = 45
        ViewHeight = 45
        ShapeScale = 46
        PixelScale = 47
        LinetypeScale = 48
        DashLength = 49
        MlineOffset = 49
        LinetypeElement = 49
        Angle = 50
        ViewportSnapAngle = 50
        ViewportTwist = 51
        Visibility = 60
        LayerLinetype = 61
        Color = 62
        HasSubentities = 66
        ViewportVisibility = 67
        ViewportActive = 68
        ViewportNumber = 69
        Int16 = 70
        ViewMode = 71
        TxtStyleFlags = 71
        RegAppFlags = 71
        ViewportCircleSides = 72
        LinetypeAlign = 72
        ViewportSnap = 73
        LinetypePdc = 73
        ViewportSnapStyle = 74
        ViewportSnapPair = 75
        Int32 = 90
        Subclass = 100
        EmbeddedObjectStart = 101
        ControlString = 102
        DimVarHandle = 105
        UcsOrg = 110
        UcsOrientationX = 111
        UcsOrientationY = 112
        XReal = 140
        Int8 = 280
        Bool = 290
        XTextString = 300
        BinaryChunk = 310
        ArbitraryHandle = 320
        SoftPointerId = 330
        HardPointerId = 340
        SoftOwnershipId = 350
        HardOwnershipId = 360
        LineWeight = 370
        PlotStyleNameType = 380
        PlotStyleNameId = 390
        ExtendedInt16 = 400
        LayoutName = 410
        ColorRgb = 420
        ColorName = 430
        Alpha = 440
        GradientObjType = 450
        Comment = 999
        ExtendedDataAsciiString = 1000
        ExtendedDataRegAppName = 1001
        ExtendedDataControlString = 1002
        ExtendedDataLayerName = 1003
        ExtendedDataBinaryChunk = 1004
        ExtendedDataHandle = 1005
        ExtendedDataXCoordinate = 1010
        ExtendedDataWorldXCoordinate = 1011
        ExtendedDataWorldXDisp = 1012
        ExtendedDataWorldXDir = 1013
        ExtendedDataYCoordinate = 1020
        ExtendedDataZCoordinate = 1030
        ExtendedDataReal = 1040
        ExtendedDataDist = 1041
        ExtendedDataScale = 1042
        ExtendedDataInteger16 = 1070
        ExtendedDataInteger32 = 1071
    End Enum

    Public Structure TypedValue
        Public ReadOnly Property TypeCode As Short
        Public ReadOnly Property Value As Object
        Public Sub New(typeCode As Integer)
            Me.TypeCode = CShort(typeCode)
        End Sub
        Public Sub New(typeCode As Integer, value As Object)
            Me.TypeCode = CShort(typeCode)
            Me.Value = value
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            If Not TypeOf obj Is TypedValue Then Return False
            Dim o = CType(obj, TypedValue)
            Return o.TypeCode = TypeCode AndAlso Object.Equals(o.Value, Value)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return TypeCode
        End Function
        Public Shared Operator =(a As TypedValue, b As TypedValue) As Boolean
            Return a.Equals(b)
        End Operator
        Public Shared Operator <>(a As TypedValue, b As TypedValue) As Boolean
            Return Not a.Equals(b)
        End Operator
        Public Overrides Function ToString() As String
            Return "(" & TypeCode & "," & If(Value Is Nothing, "", Value.ToString()) & ")"
        End Function
    End Structure

    Public Class ResultBuffer
        Implements IEnumerable(Of TypedValue), IDisposable
        Private ReadOnly pValues As New List(Of TypedValue)
        Public Sub New()
        End Sub
        Public Sub New(ParamArray values As TypedValue())
            If values IsNot Nothing Then pValues.AddRange(values)
        End Sub
        Public Sub Add(value As TypedValue)
            pValues.Add(value)
        End Sub
        Public Sub Add(value As Object)
            pValues.Add(CType(value, TypedValue))
        End Sub
        Public Function AsArray() As TypedValue()
            Return pValues.ToArray()
        End Function
        Public Function GetEnumerator() As IEnumerator(Of TypedValue) Implements IEnumerable(Of TypedValue).GetEnumerator
            Return pValues.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pValues.GetEnumerator()
        End Function
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim o = TryCast(obj, ResultBuffer)
            Return o IsNot Nothing AndAlso o.pValues.SequenceEqual(pValues)
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return pValues.Count
        End Function
        Public Overrides Function ToString() As String
            Return "(" & String.Join("", pValues.Select(Function(v) v.ToString())) & ")"
        End Function
    End Class

    Public Structure Extents3d
        Private pSet As Boolean
        Private pMin As Point3d
        Private pMax As Point3d
        Public Sub New(min As Point3d, max As Point3d)
            pMin = min : pMax = max : pSet = True
        End Sub
        Public ReadOnly Property MinPoint As Point3d
            Get
                Return pMin
            End Get
        End Property
        Public ReadOnly Property MaxPoint As Point3d
            Get
                Return pMax
            End Get
        End Property
        Public Sub AddPoint(pt As Point3d)
            If Not pSet Then
                pMin = pt : pMax = pt : pSet = True
            Else
                pMin = New Point3d(Math.Min(pMin.X, pt.X), Math.Min(pMin.Y, pt.Y), Math.Min(pMin.Z, pt.Z))
                pMax = New Point3d(Math.Max(pMax.X, pt.X), Math.Max(pMax.Y, pt.Y), Math.Max(pMax.Z, pt.Z))
            End If
        End Sub
        Public Sub AddExtents(ext As Extents3d)
            If Not ext.pSet Then Return
            AddPoint(ext.pMin)
            AddPoint(ext.pMax)
        End Sub
        Public Sub TransformBy(m As Matrix3d)
            If Not pSet Then Return
            Dim a = pMin, b = pMax
            pSet = False
            For Each x In {a.X, b.X}
                For Each y In {a.Y, b.Y}
                    For Each z In {a.Z, b.Z}
                        AddPoint(New Point3d(x, y, z).TransformBy(m))
                    Next
                Next
            Next
        End Sub
        Public Sub ExpandBy(v As Vector3d)
            AddPoint(pMin + v)
            AddPoint(pMax + v)
        End Sub
        Friend ReadOnly Property IsSet As Boolean
            Get
                Return pSet
            End Get
        End Property
        Public Overrides Function ToString() As String
            Return "(" & pMin.ToString() & "," & pMax.ToString() & ")"
        End Function
    End Structure

    Public Structure Extents2d
        Public ReadOnly Property MinPoint As Point2d
        Public ReadOnly Property MaxPoint As Point2d
        Public Sub New(min As Point2d, max As Point2d)
            MinPoint = min : MaxPoint = max
        End Sub
        Public Sub New(minX As Double, minY As Double, maxX As Double, maxY As Double)
            MinPoint = New Point2d(minX, minY) : MaxPoint = New Point2d(maxX, maxY)
        End Sub
    End Structure

    ''' <summary>Base of every object of a Database: identity (handle, owner), erase state and extended data.</summary>
    Public MustInherit Class DBObject
        Inherits Teigha.Runtime.RXObject

        Friend pDb As Database
        Friend pHandle As Long
        Friend pOwner As DBObject
        Friend pErased As Boolean
        Friend pOpenMode As OpenMode = OpenMode.ForWrite
        Friend pXData As New List(Of TypedValue)
        Friend pExtDict As DBObject

        Public ReadOnly Property ObjectId As ObjectId
            Get
                If pDb Is Nothing Then Return ObjectId.Null
                Return New ObjectId(Me)
            End Get
        End Property
        Public ReadOnly Property Id As ObjectId
            Get
                Return ObjectId
            End Get
        End Property
        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(pHandle)
            End Get
        End Property
        Public ReadOnly Property Database As Database
            Get
                Return pDb
            End Get
        End Property
        Public Property OwnerId As ObjectId
            Get
                If pOwner Is Nothing Then Return ObjectId.Null
                Return pOwner.ObjectId
            End Get
            Set(value As ObjectId)
                pOwner = value.Obj
            End Set
        End Property
        Public ReadOnly Property IsErased As Boolean
            Get
                Return pErased
            End Get
        End Property
        Public ReadOnly Property IsNewObject As Boolean
            Get
                Return pDb Is Nothing
            End Get
        End Property
        Public ReadOnly Property IsWriteEnabled As Boolean
            Get
                Return pOpenMode = OpenMode.ForWrite
            End Get
        End Property
        Public ReadOnly Property IsReadEnabled As Boolean
            Get
                Return True
            End Get
        End Property
        Public ReadOnly Property IsNotifyEnabled As Boolean
            Get
                Return pOpenMode = OpenMode.ForNotify
            End Get
        End Property

        Public Sub UpgradeOpen()
            If pOpenMode <> OpenMode.ForWrite Then
                pDb?.TransactionManager.TopTransaction?.Remember(Me)
                pOpenMode = OpenMode.ForWrite
            End If
        End Sub
        Public Sub DowngradeOpen()
            pOpenMode = OpenMode.ForRead
        End Sub

        Public Sub [Erase]()
            [Erase](True)
        End Sub
        Public Overridable Sub [Erase](erasing As Boolean)
            If erasing AndAlso pErased Then Throw New Teigha.Runtime.Exception(ErrorStatus.WasErased)
            If Not erasing AndAlso Not pErased Then Throw New Teigha.Runtime.Exception(ErrorStatus.WasNotErased)
            pDb?.TransactionManager.TopTransaction?.Remember(Me)
            pErased = erasing
        End Sub

        ''' <summary>All extended data, grouped by application (each group starts with a 1001 entry); Nothing when there is none.</summary>
        Public Property XData As ResultBuffer
            Get
                If pXData.Count = 0 Then Return Nothing
                Return New ResultBuffer(pXData.ToArray())
            End Get
            Set(value As ResultBuffer)
                If value Is Nothing Then Return
                Dim groups As New List(Of List(Of TypedValue))
                For Each tv In value
                    If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then
                        groups.Add(New List(Of TypedValue) From {tv})
                    ElseIf groups.Count = 0 Then
                        Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidResBuf, "extended data must start with the application name (1001)")
                    Else
                        groups(groups.Count - 1).Add(tv)
                    End If
                Next
                For Each g In groups
                    Dim app = CStr(g(0).Value)
                    If pDb IsNot Nothing AndAlso Not pDb.RegAppTableInternal.Has(app) Then Throw New Teigha.Runtime.Exception(ErrorStatus.RegappIdNotFound, app)
                    Dim rest = RemoveXDataGroup(pXData, app)
                    pXData = rest
                    If g.Count > 1 Then pXData.AddRange(g)
                Next
            End Set
        End Property

        Public Function GetXDataForApplication(applicationName As String) As ResultBuffer
            Dim res As New List(Of TypedValue)
            Dim inApp = False
            For Each tv In pXData
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then inApp = String.Equals(CStr(tv.Value), applicationName, StringComparison.OrdinalIgnoreCase)
                If inApp Then res.Add(tv)
            Next
            If res.Count = 0 Then Return Nothing
            Return New ResultBuffer(res.ToArray())
        End Function

        Private Shared Function RemoveXDataGroup(list As List(Of TypedValue), app As String) As List(Of TypedValue)
            Dim res As New List(Of TypedValue)
            Dim skip = False
            For Each tv In list
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName Then skip = String.Equals(CStr(tv.Value), app, StringComparison.OrdinalIgnoreCase)
                If Not skip Then res.Add(tv)
            Next
            Return res
        End Function

        Public ReadOnly Property ExtensionDictionary As ObjectId
            Get
                If pExtDict Is Nothing Then Return ObjectId.Null
                Return pExtDict.ObjectId
            End Get
        End Property
        Public Sub CreateExtensionDictionary()
            If pExtDict IsNot Nothing Then Return
            If pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotInDatabase)
            Dim d As New DBDictionary()
            pDb.AddObject(d, Me)
            pExtDict = d
        End Sub

        ''' <summary>A copy that belongs to no database (the host's Clone).</summary>
        Public Overridable Function Clone() As Object
            Dim c = CType(MemberwiseClone(), DBObject)
            CopyFields(Me, c, True)
            c.pDb = Nothing
            c.pHandle = 0
            c.pOwner = Nothing
            c.pErased = False
            c.pExtDict = Nothing
            c.pOpenMode = OpenMode.ForWrite
            Return c
        End Function

        ''' <summary>Copies every field declared from the object's class down to DBObject; lists and dictionaries are copied, not shared, when deep.</summary>
        Friend Shared Sub CopyFields(src As DBObject, dst As DBObject, deep As Boolean)
            Dim t = src.GetType()
            While t IsNot Nothing AndAlso t IsNot GetType(Teigha.Runtime.RXObject)
                For Each f In t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly)
                    Dim v = f.GetValue(src)
                    If deep AndAlso v IsNot Nothing AndAlso v.GetType().IsGenericType Then
                        Dim gt = v.GetType().GetGenericTypeDefinition()
                        If gt Is GetType(List(Of )) OrElse gt Is GetType(Dictionary(Of ,)) Then v = Activator.CreateInstance(v.GetType(), v)
                    End If
                    f.SetValue(dst, v)
                Next
                t = t.BaseType
            End While
        End Sub

        Friend Function Snapshot() As DBObject
            Dim c = CType(MemberwiseClone(), DBObject)
            CopyFields(Me, c, True)
            Return c
        End Function
    End Class

    Public Enum LineWeight
        ByLineWeightDefault = -3
        ByBlock = -2
        ByLayer = -1
        LineWeight000 = 0
        LineWeight005 = 5
        LineWeight009 = 9
        LineWeight013 = 13
        LineWeight015 = 15
        LineWeight018 = 18
        LineWeight020 = 20
        LineWeight025 = 25
        LineWeight030 = 30
        LineWeight035 = 35
        LineWeight040 = 40
        LineWeight050 = 50
        LineWeight053 = 53
        LineWeight060 = 60
        LineWeight070 = 70
        LineWeight080 = 80
        LineWeight090 = 90
        LineWeight100 = 100
        LineWeight106 = 106
        LineWeight120 = 120
        LineWeight140 = 140
        LineWeight158 = 158
        LineWeight200 = 200
        LineWeight211 = 211
    End Enum

    ''' <summary>A drawable object of a block: layer, colour, linetype, visibility, highlight, extents.</summary>
    Public MustInherit Class Entity
        Inherits DBObject

        Friend pLayer As String = "0"
        Friend pColor As Color = Color.FromColorIndex(ColorMethod.ByLayer, 256)
        Friend pLinetype As String = "ByLayer"
        Friend pLinetypeScale As Double = 1.0
        Friend pLineWeight As LineWeight = LineWeight.ByLayer
        Friend pVisible As Boolean = True
        Friend pHighlighted As Boolean

        Public Property Layer As String
            Get
                Return pLayer
            End Get
            Set(value As String)
                If pDb IsNot Nothing AndAlso Not pDb.LayerTableInternal.Has(value) Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, value)
                pLayer = value
            End Set
        End Property
        Public Property LayerId As ObjectId
            Get
                If pDb Is Nothing OrElse Not pDb.LayerTableInternal.Has(pLayer) Then Return ObjectId.Null
                Return pDb.LayerTableInternal(pLayer)
            End Get
            Set(value As ObjectId)
                Dim rec = TryCast(value.Obj, LayerTableRecord)
                If rec Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidLayer)
                pLayer = rec.Name
            End Set
        End Property
        Public Property Color As Color
            Get
                Return pColor
            End Get
            Set(value As Color)
                pColor = value
            End Set
        End Property
        Public Property ColorIndex As Integer
            Get
                Return pColor.ColorIndex
            End Get
            Set(value As Integer)
                pColor = Color.FromColorIndex(ColorMethod.ByAci, CShort(value))
            End Set
        End Property
        ''' <summary>The colour shown: the entity's own, or its layer's when by layer.</summary>
        Public ReadOnly Property EntityColor As Color
            Get
                If pColor.IsByLayer AndAlso pDb IsNot Nothing AndAlso pDb.LayerTableInternal.Has(pLayer) Then
                    Return CType(pDb.LayerTableInternal(pLayer).Obj, LayerTableRecord).Color
                End If
                Return pColor
            End Get
        End Property
        Public Property Linetype As String
            Get
                Return pLinetype
            End Get
            Set(value As String)
                pLinetype = value
            End Set
        End Property
        Public Property LinetypeId As ObjectId
            Get
                If pDb Is Nothing OrElse Not pDb.LinetypeTableInternal.Has(pLinetype) Then Return ObjectId.Null
                Return pDb.LinetypeTableInternal(pLinetype)
            End Get
            Set(value As ObjectId)
                Dim rec = TryCast(value.Obj, SymbolTableRecord)
                If rec IsNot Nothing Then pLinetype = rec.Name
            End Set
        End Property
        Public Property LinetypeScale As Double
            Get
                Return pLinetypeScale
            End Get
            Set(value As Double)
                pLinetypeScale = value
            End Set
        End Property
        Public Property LineWeight As LineWeight
            Get
                Return pLineWeight
            End Get
            Set(value As LineWeight)
                pLineWeight = value
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return pVisible
            End Get
            Set(value As Boolean)
                pVisible = value
            End Set
        End Property
        Public Sub Highlight()
            pHighlighted = True
        End Sub
        Public Sub Unhighlight()
            pHighlighted = False
        End Sub
        ''' <summary>Whether Highlight was called last (of the stand-in: the host shows it on screen only).</summary>
        Public ReadOnly Property IsHighlighted As Boolean
            Get
                Return pHighlighted
            End Get
        End Property
        Public ReadOnly Property BlockId As ObjectId
            Get
                If TypeOf pOwner Is BlockTableRecord Then Return pOwner.ObjectId
                Return ObjectId.Null
            End Get
        End Property
        Public ReadOnly Property BlockName As String
            Get
                Dim b = TryCast(pOwner, BlockTableRecord)
                If b Is Nothing Then Return ""
                Return b.Name
            End Get
        End Property
        Public Sub SetDatabaseDefaults()
            SetDatabaseDefaults(HostApplicationServices.WorkingDatabase)
        End Sub
        Public Sub SetDatabaseDefaults(db As Database)
            If db Is Nothing Then Return
            Dim cl = TryCast(db.Clayer.Obj, LayerTableRecord)
            If cl IsNot Nothing Then pLayer = cl.Name
            pColor = Color.FromColorIndex(ColorMethod.ByLayer, 256)
            pLinetype = "ByLayer"
        End Sub
        Public Sub SetPropertiesFrom(other As Entity)
            pLayer = other.pLayer
            pColor = other.pColor
            pLinetype = other.pLinetype
            pLinetypeScale = other.pLinetypeScale
            pLineWeight = other.pLineWeight
            pVisible = other.pVisible
        End Sub
        Public Overridable ReadOnly Property GeometricExtents As Extents3d
            Get
                Throw New Teigha.Runtime.Exception(ErrorStatus.NullExtents)
            End Get
        End Property
        Public Overridable Sub TransformBy(transform As Matrix3d)
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "TransformBy of " & Me.GetType().Name)
        End Sub
        Public Overridable Function GetTransformedCopy(transform As Matrix3d) As Entity
            Dim c = CType(Clone(), Entity)
            c.TransformBy(transform)
            Return c
        End Function
        Public Overridable Sub Explode(entitySet As DBObjectCollection)
            Throw New Teigha.Runtime.Exception(ErrorStatus.NotApplicable, "Explode of " & Me.GetType().Name)
        End Sub
    End Class

    Public Class HostApplicationServices
        Private Shared pWorking As Database
        ''' <summary>The database host functions work on; the host sets it to the active document's database.</summary>
        Public Shared Property WorkingDatabase As Database
            Get
                Return pWorking
            End Get
            Set(value As Database)
                pWorking = value
            End Set
        End Property
    End Class

End Namespace
