' Stand-in of the CAD host's managed API (Teigha.Runtime), a plain replacement written for building and
' running the plug-in without the host; not the vendor's code.
Namespace Teigha.Runtime

    Public Enum ErrorStatus
        OK = 0
        NotImplementedYet
        NotApplicable
        InvalidInput
        AmbiguousInput
        OutOfMemory
        InvalidOpenState
        HandleExists
        NullHandle
        UnknownHandle
        NullObjectPointer
        NullObjectId
        NullBlockName
        ContainerNotEmpty
        NullEntityPointer
        IllegalEntityType
        KeyNotFound
        DuplicateKey
        InvalidIndex
        DuplicateIndex
        AlreadyInDb
        DeletedEntry
        InvalidExtents
        InvalidSymbolTableName
        InvalidKey
        WrongObjectType
        WrongDatabase
        InvalidDwgVersion
        NotOpenForRead
        NotOpenForWrite
        NotThatKindOfClass
        InvalidBlockName
        InvalidResBuf
        InvalidLayer
        WasErased
        WasNotErased
        RegappIdNotFound
        FileNotFound
        FileAccessErr
        FilerError
        OnLockedLayer
        NullExtents
        LockViolation
        NotInDatabase
        NoDatabase
        CannotBeErasedByCaller
        SelfReference
        InvalidPlotArea
        InvalidPlotInfo
        LayoutNotCurrent
        NoLayout
        NotInBlock
        DegenerateGeometry
        NonCoplanarGeometry
        InvalidContext
        NotHandled
        MustFirstAddBlockToDb
        InvalidSymbolTableRecordName
    End Enum

    ''' <summary>The host's error: carries an ErrorStatus; Message is the status name with the "e" prefix the host uses.</summary>
    Public Class Exception
        Inherits System.Exception
        Public Sub New()
            Me.New(ErrorStatus.NotHandled)
        End Sub
        Public Sub New(errorStatus As ErrorStatus)
            MyBase.New("e" & errorStatus.ToString())
            Me.ErrorStatus = errorStatus
        End Sub
        Public Sub New(errorStatus As ErrorStatus, message As String)
            MyBase.New("e" & errorStatus.ToString() & If(String.IsNullOrEmpty(message), "", ": " & message))
            Me.ErrorStatus = errorStatus
        End Sub
        Public ReadOnly Property ErrorStatus As ErrorStatus
    End Class

    Public MustInherit Class DisposableWrapper
        Implements IDisposable
        Private pDisposed As Boolean
        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return pDisposed
            End Get
        End Property
        Public Property AutoDelete As Boolean
        Public ReadOnly Property UnmanagedObject As IntPtr
            Get
                Return IntPtr.Zero
            End Get
        End Property
        Protected Overridable Sub DeleteUnmanagedObject()
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            If pDisposed Then Return
            pDisposed = True
            DeleteUnmanagedObject()
        End Sub
    End Class

    ''' <summary>Run-time class of a host object: Name ("AcDb…") and DxfName ("LWPOLYLINE", "INSERT" …).</summary>
    Public NotInheritable Class RXClass
        Private Shared ReadOnly pByType As New Dictionary(Of Type, RXClass)
        Private ReadOnly pType As Type

        Private Sub New(t As Type)
            pType = t
        End Sub

        Friend Shared Function ForType(t As Type) As RXClass
            SyncLock pByType
                Dim c As RXClass = Nothing
                If Not pByType.TryGetValue(t, c) Then
                    c = New RXClass(t)
                    pByType(t) = c
                End If
                Return c
            End SyncLock
        End Function

        Public Shared Function GetClass(t As Type) As RXClass
            Return ForType(t)
        End Function

        Public ReadOnly Property Name As String
            Get
                Select Case pType.Name
                    Case "DBText" : Return "AcDbText"
                    Case "DBPoint" : Return "AcDbPoint"
                    Case "DBDictionary" : Return "AcDbDictionary"
                    Case "DBObject" : Return "AcDbObject"
                    Case "MText" : Return "AcDbMText"
                    Case "RXObject" : Return "AcRxObject"
                    Case Else : Return "AcDb" & pType.Name
                End Select
            End Get
        End Property

        Public ReadOnly Property DxfName As String
            Get
                Select Case pType.Name
                    Case "Polyline" : Return "LWPOLYLINE"
                    Case "Polyline2d", "Polyline3d" : Return "POLYLINE"
                    Case "BlockReference" : Return "INSERT"
                    Case "DBText" : Return "TEXT"
                    Case "AttributeReference" : Return "ATTRIB"
                    Case "AttributeDefinition" : Return "ATTDEF"
                    Case "DBPoint" : Return "POINT"
                    Case "LayerTableRecord" : Return "LAYER"
                    Case "BlockTableRecord" : Return "BLOCK_RECORD"
                    Case "TextStyleTableRecord" : Return "STYLE"
                    Case "LinetypeTableRecord" : Return "LTYPE"
                    Case "RegAppTableRecord" : Return "APPID"
                    Case "DBDictionary" : Return "DICTIONARY"
                    Case Else : Return pType.Name.ToUpperInvariant()
                End Select
            End Get
        End Property

        Public ReadOnly Property AppName As String
            Get
                Return "ObjectDBX Classes"
            End Get
        End Property

        Public ReadOnly Property MyParent As RXClass
            Get
                If pType.BaseType Is Nothing OrElse pType.BaseType Is GetType(DisposableWrapper) Then Return Nothing
                Return ForType(pType.BaseType)
            End Get
        End Property

        Public Function IsDerivedFrom(other As RXClass) As Boolean
            Return other IsNot Nothing AndAlso other.pType.IsAssignableFrom(pType)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public MustInherit Class RXObject
        Inherits DisposableWrapper
        Public Shared Function GetClass(type As Type) As RXClass
            Return RXClass.ForType(type)
        End Function
        Public Function GetRXClass() As RXClass
            Return RXClass.ForType(Me.GetType())
        End Function
    End Class

End Namespace
