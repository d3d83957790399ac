' Stand-in of the BricsCAD host's COM object model (not the vendor's code): plain classes in the
' namespaces BricscadApp and BricscadDb, reached from Document.AcadDocument and Application.AcadApplication
' (no COM registration; the plug-in does not create them by ProgId).
Imports Teigha.DatabaseServices

Namespace BricscadDb

    Public Enum AcRegenType
        acActiveViewport = 0
        acAllViewports = 1
    End Enum

    ''' <summary>A layout (model or paper space) of a document.</summary>
    Public Class AcadLayout
        Friend Sub New(name As String, modelType As Boolean, tabOrder As Integer)
            Me.Name = name
            Me.ModelType = modelType
            Me.TabOrder = tabOrder
        End Sub

        Public ReadOnly Property Name As String
        Public ReadOnly Property ModelType As Boolean
        Public ReadOnly Property TabOrder As Integer
    End Class

    ''' <summary>The layouts of a document in tab order.</summary>
    Public Class AcadLayouts
        Implements IEnumerable

        Private ReadOnly pItems As List(Of AcadLayout)

        Friend Sub New(items As List(Of AcadLayout))
            pItems = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pItems.Count
            End Get
        End Property

        ''' <summary>By index or by name.</summary>
        Default Public ReadOnly Property Item(index As Object) As AcadLayout
            Get
                If TypeOf index Is String Then
                    Dim found = pItems.FirstOrDefault(Function(l) String.Equals(l.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New ArgumentException("No layout " & CStr(index))
                    Return found
                End If
                Return pItems(CInt(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pItems.GetEnumerator()
        End Function
    End Class

End Namespace

Namespace BricscadApp

    Public Interface IAcadDocument
        ReadOnly Property Name As String
        ReadOnly Property FullName As String
        ReadOnly Property Layouts As BricscadDb.AcadLayouts
        Property ActiveLayout As BricscadDb.AcadLayout
        Sub Regen(whichViewports As BricscadDb.AcRegenType)
        Function GetVariable(name As String) As Object
        Sub SetVariable(name As String, value As Object)
    End Interface

    ''' <summary>The COM object of a document, working on the document's database.</summary>
    Public Class AcadDocument
        Implements IAcadDocument

        Private ReadOnly pDoc As Bricscad.ApplicationServices.Document

        Friend Sub New(doc As Bricscad.ApplicationServices.Document)
            pDoc = doc
        End Sub

        Public ReadOnly Property Name As String Implements IAcadDocument.Name
            Get
                Return IO.Path.GetFileName(pDoc.Name)
            End Get
        End Property

        Public ReadOnly Property FullName As String Implements IAcadDocument.FullName
            Get
                Return If(IO.Path.IsPathRooted(pDoc.Name), pDoc.Name, "")
            End Get
        End Property

        Public ReadOnly Property Layouts As BricscadDb.AcadLayouts Implements IAcadDocument.Layouts
            Get
                Dim list As New List(Of BricscadDb.AcadLayout)
                Dim db As Database = pDoc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim dict As DBDictionary = CType(tr.GetObject(db.LayoutDictionaryId, OpenMode.ForRead), DBDictionary)
                    For Each entry As DBDictionaryEntry In dict
                        Dim lay As Layout = CType(tr.GetObject(entry.Value, OpenMode.ForRead), Layout)
                        list.Add(New BricscadDb.AcadLayout(lay.LayoutName, lay.ModelType, lay.TabOrder))
                    Next
                    tr.Commit()
                End Using
                Return New BricscadDb.AcadLayouts(list.OrderBy(Function(l) l.TabOrder).ToList())
            End Get
        End Property

        ''' <summary>The current layout; setting it switches the drawing's current layout.</summary>
        Public Property ActiveLayout As BricscadDb.AcadLayout Implements IAcadDocument.ActiveLayout
            Get
                Dim cur As String = InDatabase(Function() LayoutManager.Current.CurrentLayout)
                Return Layouts(cur)
            End Get
            Set(value As BricscadDb.AcadLayout)
                InDatabase(Function()
                               LayoutManager.Current.CurrentLayout = value.Name
                               Return value.Name
                           End Function)
            End Set
        End Property

        ''' <summary>Runs f with this document's database as the working database.</summary>
        Private Function InDatabase(f As Func(Of String)) As String
            Dim old As Database = HostApplicationServices.WorkingDatabase
            HostApplicationServices.WorkingDatabase = pDoc.Database
            Try
                Return f()
            Finally
                HostApplicationServices.WorkingDatabase = old
            End Try
        End Function

        Public Sub Regen(whichViewports As BricscadDb.AcRegenType) Implements IAcadDocument.Regen
            pDoc.Editor.Regen()
        End Sub

        Public Function GetVariable(name As String) As Object Implements IAcadDocument.GetVariable
            Return Bricscad.ApplicationServices.Document.GetVariable(pDoc, name)
        End Function

        Public Sub SetVariable(name As String, value As Object) Implements IAcadDocument.SetVariable
            Bricscad.ApplicationServices.Document.SetVariable(pDoc, name, value)
        End Sub

        Public ReadOnly Property Application As AcadApplication
            Get
                Return CType(Bricscad.ApplicationServices.Application.AcadApplication, AcadApplication)
            End Get
        End Property

    End Class

    ''' <summary>The COM application object.</summary>
    Public Class AcadApplication

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Dim doc = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument
                Return If(doc Is Nothing, Nothing, CType(doc.AcadDocument, AcadDocument))
            End Get
        End Property

        Public ReadOnly Property Version As String
            Get
                Return Bricscad.ApplicationServices.Application.Version.ToString()
            End Get
        End Property

    End Class

End Namespace
