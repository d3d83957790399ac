Imports System.Windows.Forms
Imports NUnit.Framework
Imports TORTERIO.RKV
Imports TORTERIO.TORTERIOTools

<PluginFixture>
Public Class StartTests

    ''' <summary>
    ''' Closes every dialog the code opens while the action runs and gives their texts (Mono's message
    ''' box keeps its text in a field); the dialog titled confirm is answered instead: by answer, or else confirmed.
    ''' </summary>
    Friend Shared Function WithDialogsClosed(ByVal action As Action, Optional ByVal confirm As String = Nothing, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim tm As New Timer With {.Interval = 300}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                    If Not f.Modal Then Continue For
                                    If f.Text = confirm Then
                                        If answer Is Nothing Then f.DialogResult = DialogResult.OK Else answer(f)
                                        Continue For
                                    End If
                                    texts.Add(CStr(f.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(f)))
                                    f.Close()
                                Next
                            End Sub
        tm.Start()
        Try
            action()
        Finally
            tm.Stop()
        End Try
        Return texts
    End Function

    <Test>
    Public Sub LicenceRefusedStopsTheStart()
        Dim lastID As Long = TORTERIOMessaging.MessagesLastID()
        Dim dialogs = WithDialogsClosed(Sub() Call New RKV_UiMain.RKVInitialize().Initialize())
        Assert.That(TORTERIOMessaging.MessagesErrOccured(lastID), [Is].True)
        Assert.That(dialogs.Single.Trim, [Is].EqualTo("Anwendung nicht korrekt aktiviert"))
        ' Past the licence check the start would take the apps folder from the plug-in's path.
        Assert.That(RKVConfigDb.RKVConfig_TORTERIOAcadAppsBase, [Is].Empty)
    End Sub

    <Test>
    Public Sub UserInterfaceBuildsThePaletteWithItsTabs()
        WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        ' The palette set is the window that holds the main tab.
        Dim tabs As TabControl = RKV_UiMain.pRKVMainUI.Parent.Parent
        Assert.AreEqual("RKVMainUIPal", tabs.FindForm.Text)
        Assert.That(tabs.TabPages.Count, [Is].GreaterThanOrEqualTo(5))
        Assert.AreEqual(RKV_UiMain.PalName_RKVMainUI, tabs.TabPages(0).Text)
    End Sub
End Class
