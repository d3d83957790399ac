' Stand-in of the BricsCAD host API (not the vendor's code): Bricscad.EditorInput. The editor writes
' the command line to standard output (Editor.Output), reads prompt answers from the document's pending
' input and then from Editor.Input, and selects entities of the document's in-memory database.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Teigha.DatabaseServices

Namespace Bricscad.EditorInput

    Public Enum PromptStatus
        None = 5000
        Modeless = 5027
        Other = 5028
        OK = 5100
        [Error] = -5001
        Cancel = -5002
        Keyword = -5005
    End Enum

    Public Class PromptResult
        Friend Sub New(status As PromptStatus, stringResult As String)
            Me.Status = status
            Me.StringResult = stringResult
        End Sub

        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property StringResult As String
    End Class

    Public Class PromptSelectionResult
        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub

        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet
    End Class

    Public Class SelectedObject
        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub

        Public ReadOnly Property ObjectId As ObjectId
    End Class

    ''' <summary>A set of selected entities.</summary>
    Public Class SelectionSet
        Implements IEnumerable

        Private ReadOnly pIds As ObjectId()

        Friend Sub New(ids As IEnumerable(Of ObjectId))
            pIds = ids.ToArray()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return pIds.Length
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SelectedObject
            Get
                Return New SelectedObject(pIds(index))
            End Get
        End Property

        Public Function GetObjectIds() As ObjectId()
            Return CType(pIds.Clone(), ObjectId())
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return pIds.Select(Function(i) New SelectedObject(i)).ToList().GetEnumerator()
        End Function
    End Class

    ''' <summary>
    ''' A selection filter of DXF group codes: 0 type, 2 block name, 8 layer, 410 layout, 62 colour
    ''' number, 1001 application of extended data; -4 groups "&lt;AND" "&lt;OR" "&lt;XOR" "&lt;NOT" … "AND&gt;".
    ''' Strings match with the host's wildcards (* ? # @ . ~ [..] ` and commas between alternatives).
    ''' </summary>
    Public Class SelectionFilter
        Private ReadOnly pValues As TypedValue()

        Public Sub New(value As TypedValue())
            pValues = If(value, New TypedValue() {})
        End Sub

        Public Function GetFilter() As TypedValue()
            Return pValues
        End Function
    End Class

    ''' <summary>Command line, prompts, selections and view of one document.</summary>
    Public Class Editor

        ''' <summary>Host side: where the command line is written (standard output unless the host changes it).</summary>
        Public Shared Property Output As TextWriter = Console.Out
        ''' <summary>Host side: where prompt answers come from after the document's pending input.</summary>
        Public Shared Property Input As TextReader = Console.In

        Private ReadOnly pDoc As ApplicationServices.Document
        Private pImplied As ObjectId() = New ObjectId() {}
        Private pView As ViewTableRecord

        Friend Sub New(doc As ApplicationServices.Document)
            pDoc = doc
        End Sub

        Public ReadOnly Property Document As ApplicationServices.Document
            Get
                Return pDoc
            End Get
        End Property

        Public Sub WriteMessage(message As String, ParamArray parameter As Object())
            If parameter IsNot Nothing AndAlso parameter.Length > 0 Then message = String.Format(message, parameter)
            Output.Write(message)
            Output.Flush()
        End Sub

        ''' <summary>Asks for a line of text; no more input answers Cancel.</summary>
        Public Function GetString(message As String) As PromptResult
            Dim line As String = ReadAnswer(message)
            If line Is Nothing Then Return New PromptResult(PromptStatus.Cancel, "")
            Return New PromptResult(PromptStatus.OK, line)
        End Function

        Private Function ReadAnswer(message As String) As String
            WriteMessage(vbLf & message & ": ")
            Dim line As String
            If pDoc.PendingInput.Count > 0 Then
                line = pDoc.PendingInput.Dequeue()
            Else
                line = If(Input Is Nothing, Nothing, Input.ReadLine())
            End If
            If line IsNot Nothing Then Output.WriteLine(line) : Output.Flush()
            Return line
        End Function

        ''' <summary>Selects every entity in model and paper space that passes the filter; none found answers Error.</summary>
        Public Function SelectAll() As PromptSelectionResult
            Return SelectAll(Nothing)
        End Function

        Public Function SelectAll(filter As SelectionFilter) As PromptSelectionResult
            Return ToResult(Candidates(Nothing).Where(Function(c) Passes(c, filter)))
        End Function

        ''' <summary>
        ''' Uses the implied (pick-first) selection when there is one; otherwise asks on the command line
        ''' for "ALL" or entity handles (hexadecimal, separated by blanks or commas). The filter applies.
        ''' </summary>
        Public Function GetSelection() As PromptSelectionResult
            Return GetSelection(Nothing)
        End Function

        Public Function GetSelection(filter As SelectionFilter) As PromptSelectionResult
            Dim ids As IEnumerable(Of ObjectId)
            If pImplied.Length > 0 Then
                ids = pImplied
                pImplied = New ObjectId() {}
            Else
                Dim line As String = ReadAnswer("Select entities")
                If line Is Nothing Then Return New PromptSelectionResult(PromptStatus.Cancel, Nothing)
                line = line.Trim()
                If line.ToUpperInvariant() = "ALL" Then
                    ids = Nothing
                Else
                    Dim list As New List(Of ObjectId)
                    For Each part In line.Split(New Char() {" "c, ","c, ";"c}, StringSplitOptions.RemoveEmptyEntries)
                        Dim id As ObjectId
                        If pDoc.Database.TryGetObjectId(New Handle(Convert.ToInt64(part, 16)), id) Then list.Add(id)
                    Next
                    ids = list
                End If
            End If
            Return ToResult(Candidates(ids).Where(Function(c) Passes(c, filter)))
        End Function

        ''' <summary>The pick-first selection.</summary>
        Public Function SelectImplied() As PromptSelectionResult
            Return ToResult(Candidates(pImplied))
        End Function

        Public Sub SetImpliedSelection(selectedObjects As ObjectId())
            pImplied = If(selectedObjects, New ObjectId() {}).Where(Function(i) Not i.IsNull AndAlso Not i.IsErased).ToArray()
        End Sub

        Public Sub SetImpliedSelection(selectionSet As SelectionSet)
            SetImpliedSelection(If(selectionSet Is Nothing, Nothing, selectionSet.GetObjectIds()))
        End Sub

        ''' <summary>Regenerates the drawing; nothing is drawn by this host, so there is nothing to redo.</summary>
        Public Sub Regen()
        End Sub

        Public Sub UpdateScreen()
            ApplicationServices.Application.UpdateScreen()
        End Sub

        Public Sub SetCurrentView(value As ViewTableRecord)
            pView = value
        End Sub

        Public Function GetCurrentView() As ViewTableRecord
            If pView Is Nothing Then pView = New ViewTableRecord()
            Return pView
        End Function

        Private Shared Function ToResult(found As IEnumerable(Of Candidate)) As PromptSelectionResult
            Dim ids = found.Select(Function(c) c.Id).ToList()
            If ids.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(ids))
        End Function

        ''' <summary>An entity with the layout whose space holds it.</summary>
        Private Class Candidate
            Public Id As ObjectId
            Public Ent As Entity
            Public LayoutName As String
        End Class

        ''' <summary>Entities of all layout spaces (or only those of ids), read in a transaction of their own.</summary>
        Private Function Candidates(ids As IEnumerable(Of ObjectId)) As List(Of Candidate)
            Dim res As New List(Of Candidate)
            Dim wanted As HashSet(Of ObjectId) = If(ids Is Nothing, Nothing, New HashSet(Of ObjectId)(ids))
            Dim db As Database = pDoc.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim bt As BlockTable = CType(tr.GetObject(db.BlockTableId, OpenMode.ForRead), BlockTable)
                For Each btrId As ObjectId In bt
                    Dim btr As BlockTableRecord = CType(tr.GetObject(btrId, OpenMode.ForRead), BlockTableRecord)
                    If Not btr.IsLayout Then Continue For
                    Dim lay As Layout = CType(tr.GetObject(btr.LayoutId, OpenMode.ForRead), Layout)
                    For Each id As ObjectId In btr
                        If id.IsErased Then Continue For
                        If wanted IsNot Nothing AndAlso Not wanted.Contains(id) Then Continue For
                        Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        If ent IsNot Nothing Then res.Add(New Candidate With {.Id = id, .Ent = ent, .LayoutName = lay.LayoutName})
                    Next
                Next
                tr.Commit()
            End Using
            Return res
        End Function

        Private Shared Function Passes(c As Candidate, filter As SelectionFilter) As Boolean
            If filter Is Nothing Then Return True
            Dim values As TypedValue() = filter.GetFilter()
            Dim pos As Integer = 0
            Return EvalGroup(c, values, pos, "AND", Nothing)
        End Function

        ''' <summary>Evaluates values from pos up to the closing "op&gt;" (or the end) combined with op.</summary>
        Private Shared Function EvalGroup(c As Candidate, values As TypedValue(), ByRef pos As Integer, op As String, closing As String) As Boolean
            Dim results As New List(Of Boolean)
            While pos < values.Length
                Dim tv As TypedValue = values(pos)
                pos += 1
                If CInt(tv.TypeCode) = -4 Then
                    Dim s As String = CStr(tv.Value).Trim().ToUpperInvariant()
                    If s.StartsWith("<") Then
                        Dim inner As String = s.Substring(1)
                        results.Add(EvalGroup(c, values, pos, inner, inner & ">"))
                    ElseIf s = closing Then
                        Exit While
                    End If
                Else
                    results.Add(MatchValue(c, CInt(tv.TypeCode), tv.Value))
                End If
            End While
            Select Case op
                Case "OR" : Return results.Any(Function(r) r)
                Case "XOR" : Return results.Where(Function(r) r).Count() = 1
                Case "NOT" : Return Not results.All(Function(r) r)
                Case Else : Return results.All(Function(r) r)
            End Select
        End Function

        Private Shared Function MatchValue(c As Candidate, code As Integer, value As Object) As Boolean
            Select Case code
                Case 0
                    Return WcMatch(c.Id.ObjectClass.DxfName, CStr(value))
                Case 2
                    Dim br As BlockReference = TryCast(c.Ent, BlockReference)
                    Return br IsNot Nothing AndAlso WcMatch(br.Name, CStr(value))
                Case 8
                    Return WcMatch(c.Ent.Layer, CStr(value))
                Case 410
                    Return WcMatch(c.LayoutName, CStr(value))
                Case 62
                    Return c.Ent.ColorIndex = CInt(value)
                Case 1001
                    Dim apps As String = CStr(value)
                    Return apps.Split(","c).Any(Function(a) c.Ent.GetXDataForApplication(a.Trim()) IsNot Nothing)
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>The host's wildcard match, case-insensitive: "A*,B?" matches names starting with A or two-letter names starting with B; "~X*" negates.</summary>
        Public Shared Function WcMatch(text As String, pattern As String) As Boolean
            If text Is Nothing Then text = ""
            If pattern Is Nothing Then Return False
            For Each alt In SplitAlternatives(pattern)
                Dim neg As Boolean = alt.StartsWith("~")
                Dim rx As String = "^" & ToRegex(If(neg, alt.Substring(1), alt)) & "$"
                Dim m As Boolean = Regex.IsMatch(text, rx, RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)
                If m Xor neg Then Return True
            Next
            Return False
        End Function

        Private Shared Function SplitAlternatives(pattern As String) As List(Of String)
            Dim res As New List(Of String)
            Dim cur As New StringBuilder()
            Dim i As Integer = 0
            While i < pattern.Length
                Dim ch As Char = pattern(i)
                If ch = "`"c AndAlso i + 1 < pattern.Length Then
                    cur.Append(ch).Append(pattern(i + 1)) : i += 2 : Continue While
                End If
                If ch = ","c Then res.Add(cur.ToString()) : cur.Clear() Else cur.Append(ch)
                i += 1
            End While
            res.Add(cur.ToString())
            Return res
        End Function

        Private Shared Function ToRegex(p As String) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < p.Length
                Dim ch As Char = p(i)
                Select Case ch
                    Case "`"c
                        If i + 1 < p.Length Then sb.Append(Regex.Escape(p(i + 1).ToString())) : i += 1
                    Case "*"c : sb.Append(".*")
                    Case "?"c : sb.Append(".")
                    Case "#"c : sb.Append("[0-9]")
                    Case "@"c : sb.Append("[A-Za-z]")
                    Case "."c : sb.Append("[^A-Za-z0-9]")
                    Case "["c
                        Dim close As Integer = p.IndexOf("]"c, i + 1)
                        If close < 0 Then
                            sb.Append("\[")
                        Else
                            Dim body As String = p.Substring(i + 1, close - i - 1)
                            If body.StartsWith("~") Then body = "^" & body.Substring(1)
                            sb.Append("[").Append(body.Replace("\", "\\")).Append("]")
                            i = close
                        End If
                    Case Else : sb.Append(Regex.Escape(ch.ToString()))
                End Select
                i += 1
            End While
            Return sb.ToString()
        End Function

    End Class

End Namespace
