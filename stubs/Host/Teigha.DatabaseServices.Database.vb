' Stand-in of the CAD host's managed API (Teigha.DatabaseServices: Database, transactions, symbol tables,
' dictionaries, layouts), a plain in-memory replacement for building and running the plug-in without the
' host; not the vendor's code.
Imports Teigha.Geometry
Imports Teigha.Colors
Imports Teigha.Runtime

Namespace Teigha.DatabaseServices

    ''' <summary>
    ''' Opens objects and keeps, for every object it opens for write, a copy taken before the first change.
    ''' Commit keeps the changes (handing the copies to an enclosing transaction); Abort, or Dispose without
    ''' Commit, puts the copies back and takes out objects added during the transaction.
    ''' </summary>
    Public Class Transaction
        Implements IDisposable

        Private ReadOnly pTm As TransactionManager
        Private ReadOnly pSnap As New Dictionary(Of DBObject, DBObject)
        Private ReadOnly pNew As New List(Of DBObject)
        Private ReadOnly pOpened As New List(Of DBObject)
        Private pDone As Boolean

        Friend Sub New(tm As TransactionManager)
            pTm = tm
        End Sub

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return pTm
            End Get
        End Property

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            If pDone Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidOpenState, "transaction has ended")
            If id.IsNull Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectId)
            Dim o = OpenObject(id.Obj, mode, openErased, forceOpenOnLockedLayer, Me)
            If Not pOpened.Contains(o) Then pOpened.Add(o)
            Return o
        End Function

        Friend Shared Function OpenObject(o As DBObject, mode As OpenMode, openErased As Boolean, force As Boolean, tr As Transaction) As DBObject
            If o.pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotInDatabase)
            If o.pErased AndAlso Not openErased Then Throw New Teigha.Runtime.Exception(ErrorStatus.WasErased)
            If mode = OpenMode.ForWrite Then
                Dim ent = TryCast(o, Entity)
                If ent IsNot Nothing AndAlso Not force AndAlso o.pDb.LayerTableInternal.Has(ent.pLayer) Then
                    Dim lay = CType(o.pDb.LayerTableInternal(ent.pLayer).Obj, LayerTableRecord)
                    If lay.IsLocked Then Throw New Teigha.Runtime.Exception(ErrorStatus.OnLockedLayer)
                End If
                tr?.Remember(o)
            End If
            o.pOpenMode = mode
            Return o
        End Function

        ''' <summary>Keeps a copy of the object as it is now, once per transaction, for Abort.</summary>
        Friend Sub Remember(o As DBObject)
            If pDone OrElse pSnap.ContainsKey(o) OrElse pNew.Contains(o) Then Return
            pSnap(o) = o.Snapshot()
        End Sub

        Friend Sub RegisterNew(o As DBObject)
            If Not pNew.Contains(o) Then pNew.Add(o)
        End Sub

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If obj Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectPointer)
            If add Then
                If obj.pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotInDatabase)
                RegisterNew(obj)
                If Not pOpened.Contains(obj) Then pOpened.Add(obj)
            Else
                pNew.Remove(obj)
            End If
        End Sub

        Public Function GetAllObjects() As DBObjectCollection
            Dim c As New DBObjectCollection
            For Each o In pOpened
                c.Add(o)
            Next
            Return c
        End Function

        Public Overridable Sub Commit()
            If pDone Then Return
            pDone = True
            Dim parent = pTm.ParentOf(Me)
            If parent IsNot Nothing Then
                For Each kv In pSnap
                    If Not parent.pSnap.ContainsKey(kv.Key) AndAlso Not parent.pNew.Contains(kv.Key) Then parent.pSnap(kv.Key) = kv.Value
                Next
                For Each o In pNew
                    parent.RegisterNew(o)
                Next
            End If
            pTm.Remove(Me)
        End Sub

        Public Overridable Sub Abort()
            If pDone Then Return
            pDone = True
            For Each kv In pSnap
                DBObject.CopyFields(kv.Value, kv.Key, False)
            Next
            For Each o In pNew
                If Not pSnap.ContainsKey(o) Then o.pDb?.RemoveObject(o)
            Next
            pTm.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not pDone Then Abort()
        End Sub

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return pDone
            End Get
        End Property
    End Class

    Public Class OpenCloseTransaction
        Inherits Transaction
        Friend Sub New(tm As TransactionManager)
            MyBase.New(tm)
        End Sub
    End Class

    Public Class TransactionManager
        Private ReadOnly pDb As Database
        Private ReadOnly pStack As New List(Of Transaction)

        Friend Sub New(db As Database)
            pDb = db
        End Sub

        Public ReadOnly Property Database As Database
            Get
                Return pDb
            End Get
        End Property

        Public Overridable Function StartTransaction() As Transaction
            Dim t As New Transaction(Me)
            pStack.Add(t)
            Return t
        End Function

        Public Overridable Function StartOpenCloseTransaction() As Transaction
            Dim t As New OpenCloseTransaction(Me)
            pStack.Add(t)
            Return t
        End Function

        Public ReadOnly Property TopTransaction As Transaction
            Get
                If pStack.Count = 0 Then Return Nothing
                Return pStack(pStack.Count - 1)
            End Get
        End Property

        Public ReadOnly Property NumberOfActiveTransactions As Integer
            Get
                Return pStack.Count
            End Get
        End Property

        Friend Function ParentOf(t As Transaction) As Transaction
            Dim i = pStack.IndexOf(t)
            If i <= 0 Then Return Nothing
            Return pStack(i - 1)
        End Function

        Friend Sub Remove(t As Transaction)
            pStack.Remove(t)
        End Sub

        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Return GetObject(id, mode, False, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode, openErased, False)
        End Function
        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean, forceOpenOnLockedLayer As Boolean) As DBObject
            Dim t = TopTransaction
            If t Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidContext, "no active transaction")
            Return t.GetObject(id, mode, openErased, forceOpenOnLockedLayer)
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            Dim t = TopTransaction
            If t Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidContext, "no active transaction")
            t.AddNewlyCreatedDBObject(obj, add)
        End Sub

        Public Sub QueueForGraphicsFlush()
        End Sub
        Public Sub FlushGraphics()
        End Sub
    End Class

    ''' <summary>An in-memory drawing: symbol tables, block definitions with model and paper space, dictionaries, layouts.</summary>
    Public Class Database
        Inherits Teigha.Runtime.DisposableWrapper

        Friend ReadOnly pObjects As New Dictionary(Of Long, DBObject)
        Private pNextHandle As Long = &H10
        Private ReadOnly pTm As TransactionManager
        Friend BlockTableInternal As BlockTable
        Friend LayerTableInternal As LayerTable
        Friend LinetypeTableInternal As LinetypeTable
        Friend TextStyleTableInternal As TextStyleTable
        Friend RegAppTableInternal As RegAppTable
        Friend NamedDict As DBDictionary
        Friend LayoutDict As DBDictionary
        Friend pClayer As DBObject
        Friend pTextStyle As DBObject
        Friend pCurrentLayout As String = "Model"
        Private pFilename As String = ""

        Public Sub New()
            Me.New(True, True)
        End Sub

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
            pTm = New TransactionManager(Me)
            BlockTableInternal = New BlockTable() : AddObject(BlockTableInternal, Nothing)
            LayerTableInternal = New LayerTable() : AddObject(LayerTableInternal, Nothing)
            LinetypeTableInternal = New LinetypeTable() : AddObject(LinetypeTableInternal, Nothing)
            TextStyleTableInternal = New TextStyleTable() : AddObject(TextStyleTableInternal, Nothing)
            RegAppTableInternal = New RegAppTable() : AddObject(RegAppTableInternal, Nothing)
            NamedDict = New DBDictionary() : AddObject(NamedDict, Nothing)
            LayoutDict = New DBDictionary() : NamedDict.SetAt("ACAD_LAYOUT", LayoutDict)

            Dim l0 As New LayerTableRecord() With {.Name = "0"}
            LayerTableInternal.Add(l0)
            pClayer = l0
            For Each lt In {"ByBlock", "ByLayer", "Continuous"}
                LinetypeTableInternal.Add(New LinetypeTableRecord() With {.Name = lt})
            Next
            Dim st As New TextStyleTableRecord() With {.Name = "Standard", .FileName = "txt"}
            TextStyleTableInternal.Add(st)
            pTextStyle = st
            RegAppTableInternal.Add(New RegAppTableRecord() With {.Name = "ACAD"})

            Dim ms As New BlockTableRecord() With {.Name = BlockTableRecord.ModelSpace}
            BlockTableInternal.Add(ms)
            Dim ps As New BlockTableRecord() With {.Name = BlockTableRecord.PaperSpace}
            BlockTableInternal.Add(ps)
            Dim lm As New Layout() With {.LayoutName = "Model", .TabOrder = 0}
            lm.pBtr = ms : ms.pLayout = lm
            LayoutDict.SetAt("Model", lm)
            Dim l1 As New Layout() With {.LayoutName = "Layout1", .TabOrder = 1}
            l1.pBtr = ps : ps.pLayout = l1
            LayoutDict.SetAt("Layout1", l1)
            ps.AppendEntity(New Viewport() With {.CenterPoint = New Point3d(210, 148.5, 0), .Width = 420, .Height = 297, .ViewCenter = New Point2d(210, 148.5), .ViewHeight = 297})

            If Not noDocument OrElse HostApplicationServices.WorkingDatabase Is Nothing Then HostApplicationServices.WorkingDatabase = Me
        End Sub

        Friend Function AddObject(obj As DBObject, owner As DBObject) As ObjectId
            If obj Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectPointer)
            If obj.pDb IsNot Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.AlreadyInDb)
            obj.pDb = Me
            obj.pHandle = pNextHandle
            pNextHandle += 1
            obj.pOwner = owner
            obj.pErased = False
            pObjects(obj.pHandle) = obj
            pTm.TopTransaction?.RegisterNew(obj)
            Return New ObjectId(obj)
        End Function

        Friend Sub RemoveObject(obj As DBObject)
            pObjects.Remove(obj.pHandle)
            obj.pErased = True
            obj.pDb = Nothing
        End Sub

        Friend ReadOnly Property AllObjects As IEnumerable(Of DBObject)
            Get
                Return pObjects.Values.ToList()
            End Get
        End Property

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return pTm
            End Get
        End Property

        Public ReadOnly Property BlockTableId As ObjectId
            Get
                Return BlockTableInternal.ObjectId
            End Get
        End Property
        Public ReadOnly Property LayerTableId As ObjectId
            Get
                Return LayerTableInternal.ObjectId
            End Get
        End Property
        Public ReadOnly Property LinetypeTableId As ObjectId
            Get
                Return LinetypeTableInternal.ObjectId
            End Get
        End Property
        Public ReadOnly Property TextStyleTableId As ObjectId
            Get
                Return TextStyleTableInternal.ObjectId
            End Get
        End Property
        Public ReadOnly Property RegAppTableId As ObjectId
            Get
                Return RegAppTableInternal.ObjectId
            End Get
        End Property
        Public ReadOnly Property NamedObjectsDictionaryId As ObjectId
            Get
                Return NamedDict.ObjectId
            End Get
        End Property
        Public ReadOnly Property LayoutDictionaryId As ObjectId
            Get
                Return LayoutDict.ObjectId
            End Get
        End Property
        Public ReadOnly Property ContinuousLinetype As ObjectId
            Get
                Return LinetypeTableInternal("Continuous")
            End Get
        End Property
        Public ReadOnly Property ByLayerLinetype As ObjectId
            Get
                Return LinetypeTableInternal("ByLayer")
            End Get
        End Property
        Public ReadOnly Property ByBlockLinetype As ObjectId
            Get
                Return LinetypeTableInternal("ByBlock")
            End Get
        End Property
        Public Property Clayer As ObjectId
            Get
                Return pClayer.ObjectId
            End Get
            Set(value As ObjectId)
                If Not TypeOf value.Obj Is LayerTableRecord Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidLayer)
                pClayer = value.Obj
            End Set
        End Property
        Public Property Textstyle As ObjectId
            Get
                Return pTextStyle.ObjectId
            End Get
            Set(value As ObjectId)
                pTextStyle = value.Obj
            End Set
        End Property
        Public Property TileMode As Boolean
            Get
                Return String.Equals(pCurrentLayout, "Model", StringComparison.OrdinalIgnoreCase)
            End Get
            Set(value As Boolean)
                If value Then
                    pCurrentLayout = "Model"
                ElseIf TileMode Then
                    Dim first = LayoutDict.Entries.Select(Function(e) CType(e.Value, Layout)).Where(Function(l) Not l.ModelType AndAlso Not l.pErased).OrderBy(Function(l) l.TabOrder).FirstOrDefault()
                    If first IsNot Nothing Then pCurrentLayout = first.LayoutName
                End If
            End Set
        End Property
        ''' <summary>Model space, or the block of the current paper space layout.</summary>
        Public ReadOnly Property CurrentSpaceId As ObjectId
            Get
                Dim l = TryCast(LayoutDict.GetEntry(pCurrentLayout), Layout)
                If l Is Nothing Then Return BlockTableInternal(BlockTableRecord.ModelSpace)
                Return l.BlockTableRecordId
            End Get
        End Property
        Public ReadOnly Property Filename As String
            Get
                Return pFilename
            End Get
        End Property
        Public ReadOnly Property OriginalFileName As String
            Get
                Return pFilename
            End Get
        End Property
        Friend Sub SetFilename(name As String)
            pFilename = name
        End Sub

        ''' <summary>Extents of the visible entities of model space (or (0,0,0) when it is empty).</summary>
        Public ReadOnly Property Extmin As Point3d
            Get
                Return ModelExtents().MinPoint
            End Get
        End Property
        Public ReadOnly Property Extmax As Point3d
            Get
                Return ModelExtents().MaxPoint
            End Get
        End Property
        Public Sub UpdateExt(bestFit As Boolean)
        End Sub
        Private Function ModelExtents() As Extents3d
            Dim ext As New Extents3d()
            Dim ms = CType(BlockTableInternal(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            For Each e In ms.Entities
                Try
                    ext.AddExtents(CType(e, Entity).GeometricExtents)
                Catch ex As Teigha.Runtime.Exception
                End Try
            Next
            Return ext
        End Function

        Public Function GetObjectId(createIfNotFound As Boolean, objHandle As Handle, identifier As Integer) As ObjectId
            Dim o As DBObject = Nothing
            If pObjects.TryGetValue(objHandle.Value, o) Then Return New ObjectId(o)
            If createIfNotFound Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotImplementedYet, "creating an id for an unknown handle")
            Throw New Teigha.Runtime.Exception(ErrorStatus.UnknownHandle, objHandle.ToString())
        End Function

        Public Function TryGetObjectId(objHandle As Handle, ByRef id As ObjectId) As Boolean
            Dim o As DBObject = Nothing
            If pObjects.TryGetValue(objHandle.Value, o) Then
                id = New ObjectId(o)
                Return True
            End If
            id = ObjectId.Null
            Return False
        End Function

        ''' <summary>
        ''' Defines (or redefines) block blockName from the model space of source: its entities, the layers, linetypes,
        ''' text styles, registered applications and blocks they use are copied in.
        ''' </summary>
        Public Function Insert(blockName As String, source As Database, preserveSourceDatabase As Boolean) As ObjectId
            Dim tr = pTm.TopTransaction
            tr?.Remember(BlockTableInternal)
            Dim btr As BlockTableRecord
            If BlockTableInternal.Has(blockName) Then
                btr = CType(BlockTableInternal(blockName).Obj, BlockTableRecord)
                tr?.Remember(btr)
                For Each e In btr.pEntities
                    If Not e.pErased Then e.pErased = True
                Next
                btr.pEntities.Clear()
            Else
                btr = New BlockTableRecord() With {.Name = blockName}
                BlockTableInternal.Add(btr)
            End If
            Dim srcMs = CType(source.BlockTableInternal(BlockTableRecord.ModelSpace).Obj, BlockTableRecord)
            Dim map As New Dictionary(Of DBObject, DBObject)
            CopyBlockContent(srcMs, btr, source, map)
            Return btr.ObjectId
        End Function

        ''' <summary>Copies the entities of src (another database) into dst, carrying over what they refer to by name.</summary>
        Friend Sub CopyBlockContent(src As BlockTableRecord, dst As BlockTableRecord, source As Database, map As Dictionary(Of DBObject, DBObject))
            dst.Origin = src.Origin
            For Each e In src.Entities
                Dim ent = CType(e, Entity)
                ImportSymbols(ent, source, map)
                Dim c = CType(ent.Clone(), Entity)
                map(ent) = c
                dst.AppendEntity(c)
                Dim br = TryCast(ent, BlockReference)
                If br IsNot Nothing Then
                    Dim cbr = CType(c, BlockReference)
                    cbr.pBtr = ImportBlock(CType(br.pBtr, BlockTableRecord), source, map)
                    cbr.pAttribs = New List(Of DBObject)
                    For Each a In br.pAttribs
                        If a.pErased Then Continue For
                        Dim ca = CType(a.Clone(), AttributeReference)
                        ImportSymbols(CType(a, Entity), source, map)
                        AddObject(ca, cbr)
                        cbr.pAttribs.Add(ca)
                    Next
                End If
            Next
        End Sub

        Private Function ImportBlock(srcBtr As BlockTableRecord, source As Database, map As Dictionary(Of DBObject, DBObject)) As DBObject
            If srcBtr Is Nothing Then Return Nothing
            Dim done As DBObject = Nothing
            If map.TryGetValue(srcBtr, done) Then Return done
            If BlockTableInternal.Has(srcBtr.Name) Then
                done = BlockTableInternal(srcBtr.Name).Obj
                map(srcBtr) = done
                Return done
            End If
            Dim nb As New BlockTableRecord() With {.Name = srcBtr.Name}
            nb.pPathName = srcBtr.pPathName
            BlockTableInternal.Add(nb)
            map(srcBtr) = nb
            CopyBlockContent(srcBtr, nb, source, map)
            Return nb
        End Function

        Private Sub ImportSymbols(ent As Entity, source As Database, map As Dictionary(Of DBObject, DBObject))
            If source.LayerTableInternal.Has(ent.pLayer) AndAlso Not LayerTableInternal.Has(ent.pLayer) Then
                Dim sl = CType(source.LayerTableInternal(ent.pLayer).Obj, LayerTableRecord)
                Dim nl = CType(sl.Clone(), LayerTableRecord)
                LayerTableInternal.Add(nl)
            End If
            If Not LinetypeTableInternal.Has(ent.pLinetype) AndAlso source.LinetypeTableInternal.Has(ent.pLinetype) Then
                LinetypeTableInternal.Add(CType(source.LinetypeTableInternal(ent.pLinetype).Obj.Clone(), LinetypeTableRecord))
            End If
            Dim tx = TryCast(ent, DBText)
            If tx IsNot Nothing AndAlso Not TextStyleTableInternal.Has(tx.pStyleName) AndAlso source.TextStyleTableInternal.Has(tx.pStyleName) Then
                TextStyleTableInternal.Add(CType(source.TextStyleTableInternal(tx.pStyleName).Obj.Clone(), TextStyleTableRecord))
            End If
            For Each tv In ent.pXData
                If tv.TypeCode = DxfCode.ExtendedDataRegAppName AndAlso Not RegAppTableInternal.Has(CStr(tv.Value)) Then
                    RegAppTableInternal.Add(New RegAppTableRecord() With {.Name = CStr(tv.Value)})
                End If
            Next
        End Sub

        Friend Sub pDb_Remember(o As DBObject)
            pTm.TopTransaction?.Remember(o)
        End Sub

        Public Sub CloseInput(closeFile As Boolean)
        End Sub
    End Class

    Public Enum FileOpenMode
        OpenForReadAndReadShare = 1
        OpenForReadAndWriteNoShare = 2
        OpenForReadAndAllShare = 3
        OpenTryForReadShare = 4
    End Enum

    Public Enum DwgVersion
        Current = 0
        AC1015 = 23
        AC1021 = 27
        AC1024 = 29
        AC1027 = 31
        AC1032 = 33
        Newest = 33
    End Enum

    '----------------------------------------------------------------------------------------------------
    ' Symbol tables
    '----------------------------------------------------------------------------------------------------

    Public MustInherit Class SymbolTableRecord
        Inherits DBObject
        Friend pName As String = ""
        Public Property Name As String
            Get
                Return pName
            End Get
            Set(value As String)
                If value Is Nothing OrElse value.Length = 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidSymbolTableName)
                Dim tbl = TryCast(pOwner, SymbolTable)
                If tbl IsNot Nothing AndAlso Not String.Equals(value, pName, StringComparison.OrdinalIgnoreCase) AndAlso tbl.Has(value) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateKey, value)
                pName = value
            End Set
        End Property
        Public ReadOnly Property IsDependent As Boolean
            Get
                Return pName.Contains("|")
            End Get
        End Property
        Public ReadOnly Property IsResolved As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public MustInherit Class SymbolTable
        Inherits DBObject
        Implements IEnumerable(Of ObjectId)

        Friend pRecords As New List(Of DBObject)

        Friend Function Find(name As String) As DBObject
            For Each r In pRecords
                If Not r.pErased AndAlso String.Equals(CType(r, SymbolTableRecord).pName, name, StringComparison.OrdinalIgnoreCase) Then Return r
            Next
            Return Nothing
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim r = Find(key)
                If r Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, key)
                Return r.ObjectId
            End Get
        End Property

        Public Function Has(key As String) As Boolean
            Return key IsNot Nothing AndAlso Find(key) IsNot Nothing
        End Function

        Public Function Has(id As ObjectId) As Boolean
            Return id.Obj IsNot Nothing AndAlso Not id.Obj.pErased AndAlso pRecords.Contains(id.Obj)
        End Function

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If value Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullObjectPointer)
            If String.IsNullOrEmpty(value.pName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.InvalidSymbolTableName)
            If Has(value.pName) Then Throw New Teigha.Runtime.Exception(ErrorStatus.DuplicateKey, value.pName)
            If pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotInDatabase)
            pDb.TransactionManager.TopTransaction?.Remember(Me)
            Dim id = pDb.AddObject(value, Me)
            pRecords.Add(value)
            Return id
        End Function

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return pRecords.Where(Function(r) Not r.pErased).Select(Function(r) r.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class LayerTable
        Inherits SymbolTable
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord
        Friend pColor As Color = Color.FromColorIndex(ColorMethod.ByAci, 7)
        Public Property Color As Color
            Get
                Return pColor
            End Get
            Set(value As Color)
                pColor = value
            End Set
        End Property
        Public Property IsOff As Boolean
        Public Property IsFrozen As Boolean
        Public Property IsLocked As Boolean
        Public Property IsPlottable As Boolean = True
        Public Property IsHidden As Boolean
        Public Property Description As String = ""
        Public Property LineWeight As LineWeight = LineWeight.ByLineWeightDefault
        Friend pLinetype As String = "Continuous"
        Public Property LinetypeObjectId As ObjectId
            Get
                If pDb Is Nothing OrElse Not pDb.LinetypeTableInternal.Has(pLinetype) Then Return ObjectId.Null
                Return pDb.LinetypeTableInternal(pLinetype)
            End Get
            Set(value As ObjectId)
                Dim r = TryCast(value.Obj, SymbolTableRecord)
                If r IsNot Nothing Then pLinetype = r.Name
            End Set
        End Property
        Public ReadOnly Property IsUsed As Boolean
            Get
                If pDb Is Nothing Then Return False
                Return pDb.AllObjects.OfType(Of Entity)().Any(Function(e) Not e.pErased AndAlso String.Equals(e.pLayer, pName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class LinetypeTable
        Inherits SymbolTable
    End Class

    Public Class LinetypeTableRecord
        Inherits SymbolTableRecord
        Public Property AsciiDescription As String = ""
        Public Property PatternLength As Double
    End Class

    Public Class TextStyleTable
        Inherits SymbolTable
    End Class

    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord
        Public Property FileName As String = ""
        Public Property BigFontFileName As String = ""
        Public Property TextSize As Double
        Public Property XScale As Double = 1.0
        Public Property ObliquingAngle As Double
    End Class

    Public Class RegAppTable
        Inherits SymbolTable
    End Class

    Public Class RegAppTableRecord
        Inherits SymbolTableRecord
    End Class

    Public Class BlockTable
        Inherits SymbolTable
    End Class

    ''' <summary>A block definition: its entities in drawing order; model space and paper spaces are blocks too.</summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord
        Implements IEnumerable(Of ObjectId)

        Public Const ModelSpace As String = "*Model_Space"
        Public Const PaperSpace As String = "*Paper_Space"

        Friend pEntities As New List(Of DBObject)
        Friend pLayout As DBObject
        Friend pPathName As String = ""

        Public Property Origin As Point3d
        Public Property Comments As String = ""
        Public Property Explodable As Boolean = True

        Public Function AppendEntity(entity As Entity) As ObjectId
            If entity Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NullEntityPointer)
            If pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.MustFirstAddBlockToDb)
            If entity.pDb IsNot Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.AlreadyInDb)
            pDb.TransactionManager.TopTransaction?.Remember(Me)
            If Not pDb.LayerTableInternal.Has(entity.pLayer) Then entity.pLayer = "0"
            Dim id = pDb.AddObject(entity, Me)
            pEntities.Add(entity)
            Return id
        End Function

        ''' <summary>The entities not erased, in drawing order (a copy, so the block may change while it is walked).</summary>
        Friend ReadOnly Property Entities As List(Of DBObject)
            Get
                Return pEntities.Where(Function(e) Not e.pErased).ToList()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of ObjectId) Implements IEnumerable(Of ObjectId).GetEnumerator
            Return Entities.Select(Function(e) e.ObjectId).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public ReadOnly Property IsLayout As Boolean
            Get
                Return pLayout IsNot Nothing
            End Get
        End Property
        Public Property LayoutId As ObjectId
            Get
                If pLayout Is Nothing Then Return ObjectId.Null
                Return pLayout.ObjectId
            End Get
            Set(value As ObjectId)
                pLayout = value.Obj
            End Set
        End Property
        Public ReadOnly Property IsAnonymous As Boolean
            Get
                Return pName.StartsWith("*") AndAlso Not IsLayout
            End Get
        End Property
        Public ReadOnly Property IsFromExternalReference As Boolean
            Get
                Return pPathName.Length > 0
            End Get
        End Property
        Public ReadOnly Property IsFromOverlayReference As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property IsDynamicBlock As Boolean
            Get
                Return False
            End Get
        End Property
        Public Property PathName As String
            Get
                Return pPathName
            End Get
            Set(value As String)
                pPathName = If(value, "")
            End Set
        End Property
        Public ReadOnly Property HasAttributeDefinitions As Boolean
            Get
                Return Entities.OfType(Of AttributeDefinition)().Any()
            End Get
        End Property

        ''' <summary>References to this block that are not erased, found in the whole database.</summary>
        Public Function GetBlockReferenceIds(directOnly As Boolean, forceValidity As Boolean) As ObjectIdCollection
            Dim res As New ObjectIdCollection
            If pDb Is Nothing Then Return res
            For Each o In pDb.AllObjects.OrderBy(Function(x) x.pHandle)
                Dim br = TryCast(o, BlockReference)
                If br IsNot Nothing AndAlso Not br.pErased AndAlso br.pBtr Is Me AndAlso br.pOwner IsNot Nothing AndAlso Not br.pOwner.pErased Then res.Add(br.ObjectId)
            Next
            Return res
        End Function

        Public Function GetAnonymousBlockIds() As ObjectIdCollection
            Return New ObjectIdCollection()
        End Function
    End Class

    Public MustInherit Class AbstractViewTableRecord
        Inherits SymbolTableRecord
        Public Property CenterPoint As Point2d
        Public Property Width As Double
        Public Property Height As Double
        Public Property Target As Point3d
        Public Property ViewDirection As Vector3d = Vector3d.ZAxis
        Public Property ViewTwist As Double
    End Class

    Public Class ViewTableRecord
        Inherits AbstractViewTableRecord
    End Class

    '----------------------------------------------------------------------------------------------------
    ' Dictionaries
    '----------------------------------------------------------------------------------------------------

    Public Structure DBDictionaryEntry
        Public ReadOnly Property Key As String
        Public ReadOnly Property Value As ObjectId
        Public Sub New(key As String, value As ObjectId)
            Me.Key = key : Me.Value = value
        End Sub
        Public Property m_key As String
            Get
                Return Key
            End Get
            Set(value As String)
            End Set
        End Property
    End Structure

    ''' <summary>Named objects, keys compared without case, kept in the order they were set.</summary>
    Public Class DBDictionary
        Inherits DBObject
        Implements IEnumerable(Of DBDictionaryEntry)

        Friend pItems As New List(Of KeyValuePair(Of String, DBObject))

        Private Function IndexOfKey(key As String) As Integer
            For i = 0 To pItems.Count - 1
                If Not pItems(i).Value.pErased AndAlso String.Equals(pItems(i).Key, key, StringComparison.OrdinalIgnoreCase) Then Return i
            Next
            Return -1
        End Function

        Friend Function GetEntry(key As String) As DBObject
            Dim i = IndexOfKey(key)
            If i < 0 Then Return Nothing
            Return pItems(i).Value
        End Function

        Friend ReadOnly Property Entries As List(Of KeyValuePair(Of String, DBObject))
            Get
                Return pItems.Where(Function(kv) Not kv.Value.pErased).ToList()
            End Get
        End Property

        Public Function SetAt(searchKey As String, newValue As DBObject) As ObjectId
            If pDb Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.NotInDatabase)
            pDb.TransactionManager.TopTransaction?.Remember(Me)
            Dim i = IndexOfKey(searchKey)
            If newValue.pDb Is Nothing Then pDb.AddObject(newValue, Me) Else newValue.pOwner = Me
            If i >= 0 Then
                pItems(i) = New KeyValuePair(Of String, DBObject)(searchKey, newValue)
            Else
                pItems.Add(New KeyValuePair(Of String, DBObject)(searchKey, newValue))
            End If
            Return newValue.ObjectId
        End Function

        Public Function GetAt(entryName As String) As ObjectId
            Dim o = GetEntry(entryName)
            If o Is Nothing Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, entryName)
            Return o.ObjectId
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Return GetAt(key)
            End Get
        End Property

        Public Function Contains(entryName As String) As Boolean
            Return IndexOfKey(entryName) >= 0
        End Function

        Public Function Contains(id As ObjectId) As Boolean
            Return pItems.Any(Function(kv) kv.Value Is id.Obj AndAlso Not kv.Value.pErased)
        End Function

        Public Function Remove(key As String) As ObjectId
            Dim i = IndexOfKey(key)
            If i < 0 Then Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound, key)
            pDb?.TransactionManager.TopTransaction?.Remember(Me)
            Dim o = pItems(i).Value
            pItems.RemoveAt(i)
            Return o.ObjectId
        End Function

        Public Sub Remove(id As ObjectId)
            For i = 0 To pItems.Count - 1
                If pItems(i).Value Is id.Obj Then
                    pDb?.TransactionManager.TopTransaction?.Remember(Me)
                    pItems.RemoveAt(i)
                    Return
                End If
            Next
            Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound)
        End Sub

        Public Function NameAt(id As ObjectId) As String
            For Each kv In pItems
                If kv.Value Is id.Obj Then Return kv.Key
            Next
            Throw New Teigha.Runtime.Exception(ErrorStatus.KeyNotFound)
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Entries.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator(Of DBDictionaryEntry) Implements IEnumerable(Of DBDictionaryEntry).GetEnumerator
            Return Entries.Select(Function(kv) New DBDictionaryEntry(kv.Key, kv.Value.ObjectId)).ToList().GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Xrecord
        Inherits DBObject
        Friend pData As New List(Of TypedValue)
        Public Property Data As ResultBuffer
            Get
                Return New ResultBuffer(pData.ToArray())
            End Get
            Set(value As ResultBuffer)
                pData = If(value Is Nothing, New List(Of TypedValue), value.AsArray().ToList())
            End Set
        End Property
    End Class

End Namespace
