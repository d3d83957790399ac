Imports System.Windows.Forms

Namespace TORTERIOTools

    ''' <summary>
    ''' The program's message list. Every message gets the next ID; callers take MessagesLastID
    ''' before a step, then ask MessagesErrOccured and MessagesShow about the messages added after it.
    ''' </summary>
    Public Module TORTERIOMessaging

        ''' <summary>
        ''' The kind of a message and, in MessagesShow, the kinds to show. Every kind with the Error
        ''' bit counts as an error in MessagesErrOccured.
        ''' </summary>
        <Flags>
        Public Enum MsgTypes
            Info = 1
            Warning = 2
            Exklamation = 4
            [Error] = 8
            ReadConfig = 16
            Import = 32
            CheckResults = 64
            Warnings = Warning Or Exklamation
            Errors = [Error]
            Everything = 127
            All = 255
        End Enum

        Private Class Message
            Public ID As Long
            Public Text As String
            Public Source As String
            Public Ex As Exception
            Public Type As MsgTypes
        End Class

        Private ReadOnly pMessages As New List(Of Message)
        Private pLastID As Long = 0

        ''' <summary>
        ''' Adds a message. A message with an exception counts as an error whatever its type.
        ''' When showNow is True the message is shown at once. ex is an Exception or the VB Err object.
        ''' </summary>
        Public Function MessageAdd(ByVal text As String, Optional ByVal source As String = "", Optional ByVal ex As Object = Nothing,
                                   Optional ByVal type As MsgTypes = MsgTypes.Error, Optional ByVal showNow As Boolean = False,
                                   Optional ByVal owner As IWin32Window = Nothing) As Long
            SyncLock pMessages
                Dim before As Long = pLastID
                pLastID += 1
                pMessages.Add(New Message With {.ID = pLastID, .Text = text, .Source = source, .Ex = If(TypeOf ex Is ErrObject, DirectCast(ex, ErrObject).GetException, TryCast(ex, Exception)), .Type = type})
                If showNow Then MessagesShow(before, MsgTypes.All, owner)
                Return pLastID
            End SyncLock
        End Function

        ''' <summary>
        ''' The ID of the last message added. The types are taken for the callers' form only: the
        ''' ID is counted over all messages, so that a later MessagesErrOccured sees every message
        ''' added after it.
        ''' </summary>
        Public Function MessagesLastID(Optional ByVal types As MsgTypes = MsgTypes.All) As Long
            Return pLastID
        End Function

        ''' <summary>True when an error (a message of an error kind or with an exception) was added after lastID.</summary>
        Public Function MessagesErrOccured(ByVal lastID As Long) As Boolean
            SyncLock pMessages
                Return pMessages.Exists(Function(m) m.ID > lastID AndAlso ((m.Type And MsgTypes.Error) = MsgTypes.Error OrElse m.Ex IsNot Nothing))
            End SyncLock
        End Function

        ''' <summary>
        ''' Shows in one message box the messages added after lastID whose kind is among types.
        ''' withSource adds where a message comes from, withException the exception's text;
        ''' removeShown takes the shown messages off the list.
        ''' </summary>
        Public Sub MessagesShow(ByVal lastID As Long, Optional ByVal types As MsgTypes = MsgTypes.All, Optional ByVal owner As IWin32Window = Nothing,
                                Optional ByVal withSource As Boolean = False, Optional ByVal withException As Boolean = True,
                                Optional ByVal removeShown As Boolean = False)
            Dim shown As List(Of Message)
            SyncLock pMessages
                shown = pMessages.FindAll(Function(m) m.ID > lastID AndAlso (m.Type And types) <> 0)
                If removeShown Then pMessages.RemoveAll(Function(m) shown.Contains(m))
            End SyncLock
            If shown.Count = 0 Then Exit Sub

            Dim text As New System.Text.StringBuilder
            Dim isError As Boolean = False
            For Each m In shown
                text.AppendLine(m.Text)
                If withSource AndAlso Not String.IsNullOrEmpty(m.Source) Then text.AppendLine("    (" & m.Source & ")")
                If withException AndAlso m.Ex IsNot Nothing Then text.AppendLine("    " & m.Ex.Message)
                isError = isError OrElse (m.Type And MsgTypes.Error) = MsgTypes.Error OrElse m.Ex IsNot Nothing
            Next
            MessageBox.Show(owner, text.ToString, "RKV", MessageBoxButtons.OK, If(isError, MessageBoxIcon.Error, MessageBoxIcon.Information))
        End Sub

    End Module

End Namespace
