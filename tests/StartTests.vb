Imports System.Windows.Forms
Imports NUnit.Framework
Imports TORTERIO.RKV
Imports TORTERIO.TORTERIOTools

<PluginFixture>
Public Class StartTests

    ''' <summary>Closes every dialog the code opens while the action runs.</summary>
    Friend Shared Sub WithDialogsClosed(ByVal action As Action)
        Dim tm As New Timer With {.Interval = 300}
        AddHandler tm.Tick, Sub()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
                                    If f.Modal Then f.Close()
                                Next
                            End Sub
        tm.Start()
        Try
            action()
        Finally
            tm.Stop()
        End Try
    End Sub

    <Test>
    Public Sub LicenceRefusedStopsTheStart()
        Dim lastID As Long = TORTERIOMessaging.MessagesLastID()
        WithDialogsClosed(Sub() Call New RKV_UiMain.RKVInitialize().Initialize())
        Assert.That(TORTERIOMessaging.MessagesErrOccured(lastID), [Is].True, "Anwendung nicht korrekt aktiviert")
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
