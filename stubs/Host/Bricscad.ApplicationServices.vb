' Stand-in of the BricsCAD host API (not the vendor's code): Bricscad.ApplicationServices. The host is
' this process: documents are in-memory Teigha databases, the command line is standard output.
Imports System.IO
Imports System.Windows.Forms
Imports Teigha.DatabaseServices

Namespace Bricscad.ApplicationServices

    ''' <summary>The host application: version, main window, documents and system variables.</summary>
    Public NotInheritable Class Application

        Private Sub New()
        End Sub

        Private Shared ReadOnly pDocumentManager As New DocumentCollection()
        Private Shared pMainWindow As New Windows.Window()
        Private Shared pAcadApplication As BricscadApp.AcadApplication

        ''' <summary>Version of the host program.</summary>
        Public Shared ReadOnly Property Version As Version = New Version(23, 2, 6, 0)

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return pDocumentManager
            End Get
        End Property

        ''' <summary>The host's main window; a host with a real main form hands it over with SetMainWindow.</summary>
        Public Shared ReadOnly Property MainWindow As Windows.Window
            Get
                Return pMainWindow
            End Get
        End Property

        ''' <summary>Host side: makes form the main window (dialogs center on it, palettes dock to it).</summary>
        Public Shared Sub SetMainWindow(form As Form)
            pMainWindow = New Windows.Window(form)
        End Sub

        ''' <summary>The COM application object.</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                If pAcadApplication Is Nothing Then pAcadApplication = New BricscadApp.AcadApplication()
                Return pAcadApplication
            End Get
        End Property

        Public Shared Sub ShowAlertDialog(message As String)
            MessageBox.Show(message, MainWindow.Text)
        End Sub

        Public Shared Function ShowModalDialog(formToShow As Form) As DialogResult
            Return formToShow.ShowDialog()
        End Function

        Public Shared Function ShowModalDialog(owner As IWin32Window, formToShow As Form) As DialogResult
            Return formToShow.ShowDialog(owner)
        End Function

        Public Shared Sub ShowModelessDialog(formToShow As Form)
            formToShow.Show()
        End Sub

        ''' <summary>Reads a system variable of the active document; an unknown name raises an error.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Return Document.GetVariable(DocumentManager.MdiActiveDocument, name)
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            Document.SetVariable(DocumentManager.MdiActiveDocument, name, value)
        End Sub

        ''' <summary>Repaints the host's windows (the palettes).</summary>
        Public Shared Sub UpdateScreen()
            System.Windows.Forms.Application.DoEvents()
        End Sub

    End Class

    Public Class DocumentCollectionEventArgs
        Inherits EventArgs

        Public Sub New(doc As Document)
            Document = doc
        End Sub

        Public ReadOnly Property Document As Document
    End Class

    Public Delegate Sub DocumentCollectionEventHandler(sender As Object, e As DocumentCollectionEventArgs)

    ''' <summary>
    ''' The open documents. Setting MdiActiveDocument raises DocumentToBeDeactivated for the old and
    ''' DocumentActivated for the new document and makes its database the working database.
    ''' </summary>
    Public Class DocumentCollection
        Implements IEnumerable

        Private ReadOnly pDocs As New List(Of Document)
        Private pActive As Document
        Private pNewCounter As Integer = 0

        Public Event DocumentActivated As DocumentCollectionEventHandler
        Public Event DocumentToBeDeactivated As DocumentCollectionEventHandler
        Public Event DocumentCreated As DocumentCollectionEventHandler
        Public Event DocumentToBeDestroyed As DocumentCollectionEventHandler
        Public Event DocumentDestroyed As DocumentCollectionEventHandler

        Friend Sub New()
        End Sub

        Public Property MdiActiveDocument As Document
            Get
                Return pActive
            End Get
            Set(value As Document)
                If value Is pActive Then Return
                If pActive IsNot Nothing Then RaiseEvent DocumentToBeDeactivated(Me, New DocumentCollectionEventArgs(pActive))
                pActive = value
                If value IsNot Nothing Then HostApplicationServices.WorkingDatabase = value.Database
                RaiseEvent DocumentActivated(Me, New DocumentCollectionEventArgs(value))
            End Set
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return pDocs.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pDocs.ToList().GetEnumerator()
        End Function

        ''' <summary>Opens a drawing file as a new active document; an already open one is activated.</summary>
        Public Function Open(fileName As String) As Document
            Return Open(fileName, False)
        End Function

        Public Function Open(fileName As String, forReadOnly As Boolean) As Document
            Return Open(fileName, forReadOnly, "")
        End Function

        Public Function Open(fileName As String, forReadOnly As Boolean, password As String) As Document
            Dim full As String = Path.GetFullPath(fileName)
            For Each d In pDocs
                If String.Equals(d.Name, full, StringComparison.OrdinalIgnoreCase) Then
                    MdiActiveDocument = d
                    Return d
                End If
            Next
            If Not File.Exists(full) Then Throw New Teigha.Runtime.Exception(Teigha.Runtime.ErrorStatus.FileNotFound, full)
            Dim db As New Database(True, True)
            db.ReadDwgFile(full, FileShare.Read, True, "")
            Return AddDocument(New Document(full, db, forReadOnly))
        End Function

        ''' <summary>Creates a new drawing (Drawing1.dwg, Drawing2.dwg …) and makes it active.</summary>
        Public Function Add(templateFileName As String) As Document
            pNewCounter += 1
            Return AddDocument(New Document("Drawing" & pNewCounter & ".dwg", New Database(True, True), False))
        End Function

        Private Function AddDocument(doc As Document) As Document
            pDocs.Add(doc)
            RaiseEvent DocumentCreated(Me, New DocumentCollectionEventArgs(doc))
            MdiActiveDocument = doc
            Return doc
        End Function

        Friend Sub Close(doc As Document)
            If Not pDocs.Contains(doc) Then Return
            RaiseEvent DocumentToBeDestroyed(Me, New DocumentCollectionEventArgs(doc))
            pDocs.Remove(doc)
            If pActive Is doc Then
                MdiActiveDocument = If(pDocs.Count > 0, pDocs(pDocs.Count - 1), Nothing)
            End If
            RaiseEvent DocumentDestroyed(Me, New DocumentCollectionEventArgs(doc))
        End Sub

    End Class

    ''' <summary>An open drawing: its database, its editor (command line and selections) and its COM object.</summary>
    Public Class Document

        Private ReadOnly pDb As Database
        Private ReadOnly pEditor As EditorInput.Editor
        Private pCom As BricscadApp.AcadDocument
        Private pLocks As Integer = 0
        Friend ReadOnly Vars As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"BACKGROUNDPLOT", 2}, {"FILEDIA", 1}, {"CMDECHO", 1}, {"PICKFIRST", 1}, {"CMDDIA", 1}}

        ''' <summary>Host side: a document of the given name over a database (DocumentCollection.Open/Add make them).</summary>
        Public Sub New(name As String, db As Database, isReadOnly As Boolean)
            Me.Name = name
            pDb = db
            Me.IsReadOnly = isReadOnly
            pEditor = New EditorInput.Editor(Me)
        End Sub

        ''' <summary>Full file name of the drawing; a new drawing has only its name (Drawing1.dwg).</summary>
        Public ReadOnly Property Name As String

        Public ReadOnly Property IsReadOnly As Boolean

        Public ReadOnly Property Database As Database
            Get
                Return pDb
            End Get
        End Property

        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return pDb.TransactionManager
            End Get
        End Property

        Public ReadOnly Property Editor As EditorInput.Editor
            Get
                Return pEditor
            End Get
        End Property

        Public ReadOnly Property IsActive As Boolean
            Get
                Return Application.DocumentManager.MdiActiveDocument Is Me
            End Get
        End Property

        ''' <summary>The COM document object (BricscadApp.AcadDocument).</summary>
        Public ReadOnly Property AcadDocument As Object
            Get
                If pCom Is Nothing Then pCom = New BricscadApp.AcadDocument(Me)
                Return pCom
            End Get
        End Property

        ''' <summary>Locks the document for changes from outside a command; disposing the lock releases it.</summary>
        Public Function LockDocument() As DocumentLock
            pLocks += 1
            Return New DocumentLock(Me)
        End Function

        Friend Sub Unlock()
            If pLocks > 0 Then pLocks -= 1
        End Sub

        Public ReadOnly Property IsLocked As Boolean
            Get
                Return pLocks > 0
            End Get
        End Property

        ''' <summary>Strings sent to the command line; the host runs them after the current command, prompts read them first.</summary>
        Public ReadOnly Property PendingInput As New Queue(Of String)

        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            If echoCommand Then pEditor.WriteMessage(command)
            PendingInput.Enqueue(command)
        End Sub

        ''' <summary>Closes the document without saving.</summary>
        Public Sub CloseAndDiscard()
            Application.DocumentManager.Close(Me)
        End Sub

        ''' <summary>Saves the drawing to fileName, then closes it.</summary>
        Public Sub CloseAndSave(fileName As String)
            pDb.SaveAs(fileName, DwgVersion.Current)
            Application.DocumentManager.Close(Me)
        End Sub

        Friend Shared Function GetVariable(doc As Document, name As String) As Object
            Select Case name.ToUpperInvariant()
                Case "DWGNAME"
                    Return If(doc Is Nothing, "", Path.GetFileName(doc.Name))
                Case "DWGPREFIX"
                    Dim dir As String = If(doc Is Nothing, "", Path.GetDirectoryName(doc.Name))
                    Return If(String.IsNullOrEmpty(dir), "", dir & "\")
                Case "CTAB"
                    Return LayoutManager.Current.CurrentLayout
            End Select
            If doc IsNot Nothing AndAlso doc.Vars.ContainsKey(name) Then Return doc.Vars(name)
            Throw New ArgumentException("Unknown system variable: " & name)
        End Function

        Friend Shared Sub SetVariable(doc As Document, name As String, value As Object)
            If name.ToUpperInvariant() = "CTAB" Then
                LayoutManager.Current.CurrentLayout = CStr(value)
                Return
            End If
            If doc Is Nothing OrElse Not doc.Vars.ContainsKey(name) Then Throw New ArgumentException("Unknown or read-only system variable: " & name)
            doc.Vars(name) = value
        End Sub

    End Class

    ''' <summary>A lock on a document; Dispose releases it.</summary>
    Public Class DocumentLock
        Implements IDisposable

        Private pDoc As Document

        Friend Sub New(doc As Document)
            pDoc = doc
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If pDoc IsNot Nothing Then pDoc.Unlock()
            pDoc = Nothing
        End Sub

    End Class

End Namespace
