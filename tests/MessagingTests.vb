Imports NUnit.Framework
Imports TORTERIO.TORTERIOTools

<PluginFixture>
Public Class MessagingTests
    <Test>
    Public Sub ErrorAddedAfterLastIdIsReported()
        Dim lastID As Long = TORTERIOMessaging.MessagesLastID(TORTERIOMessaging.MsgTypes.All)
        TORTERIOMessaging.MessageAdd("Datei schon vorhanden.", "Test", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
        Assert.That(TORTERIOMessaging.MessagesErrOccured(lastID), [Is].False, "a warning is no error")
        TORTERIOMessaging.MessageAdd("Fehler beim Laden der Configs", "Test", New InvalidOperationException("x"), TORTERIOMessaging.MsgTypes.Exklamation, False, Nothing)
        Assert.That(TORTERIOMessaging.MessagesErrOccured(lastID), [Is].True, "a message with an exception is an error")
        Dim afterID As Long = TORTERIOMessaging.MessagesLastID()
        TORTERIOMessaging.MessageAdd("Anwendung nicht korrekt aktiviert", "Test", Nothing, TORTERIOMessaging.MsgTypes.All, False, Nothing)
        Assert.That(TORTERIOMessaging.MessagesErrOccured(afterID), [Is].True)
        Assert.That(TORTERIOMessaging.MessagesErrOccured(TORTERIOMessaging.MessagesLastID()), [Is].False, "nothing after the last ID")
    End Sub
End Class
