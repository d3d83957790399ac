Imports System.IO
Imports System.Windows.Forms
Imports NUnit.Framework
Imports TORTERIO.RKV
Imports TORTERIO.TORTERIOTools

''' <summary>The config database on MariaDB (.ci/db loads the shipped schema and sample).</summary>
<PluginFixture>
Public Class ConfigDbTests

    Friend Shared ReadOnly Property ShippedConfigFile As String
        Get
            Return Path.Combine(TestContext.CurrentContext.TestDirectory, "Apps", "RKV", "Ver", "ConfigDb", "RKV_local.sqldef")
        End Get
    End Property

    Friend Shared Function Find(ByVal name As String) As Control
        Return RKV_UiMain.pRKVMainUI.Controls.Find(name, True)(0)
    End Function

    ''' <summary>The plug-in's My.Settings, which are Friend.</summary>
    Friend Shared Property Setting(ByVal name As String) As Object
        Get
            Return SettingsObject()(name)
        End Get
        Set(value As Object)
            SettingsObject()(name) = value
        End Set
    End Property

    Friend Shared Function SettingsObject() As Configuration.ApplicationSettingsBase
        Return GetType(RKVConfigDb).Assembly.GetType("TORTERIO.My.MySettings").GetProperty("Default").GetValue(Nothing)
    End Function

    ''' <summary>Types the shipped config file into the palette's config file box, afresh even when it shows it already.</summary>
    Friend Shared Sub ChooseShippedConfigFile()
        Find("CMB_RKVConfig_MdbFullFileName").Text = ""
        Find("CMB_RKVConfig_MdbFullFileName").Text = ShippedConfigFile
    End Sub

    Friend Shared Sub UseShippedConfigFile()
        RKVConfigDb.RKVConfig_MdbFullFileName = ShippedConfigFile
        Assert.That(RKVConfigDb.getFullFilenameChecked(True), [Is].EqualTo(ShippedConfigFile))
    End Sub

    <Test>
    Public Sub ConfigFileFillsTheConfigsAndTheChosenConfigItsTradesWithTheSavedTicks()
        StartTests.WithDialogsClosed(Sub()
                                         RKV_UiMain.RKVInitialize.InitializeValues_UserInterface()
                                         Setting("RKVImport_TreeMarks") = "$CKP1;3;"
                                         ' The saved ticks are read once per palette; an earlier test may have read them.
                                         GetType(UC_RKVMainUI).GetField("pTreeCfgMarkList", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(RKV_UiMain.pRKVMainUI, Nothing)
                                         ChooseShippedConfigFile()
                                     End Sub)
        Dim configs As ComboBox = Find("COMB_RKVConfig_Selected")
        Assert.That(configs.Items.Cast(Of Object).Select(Function(c) c.ToString), [Is].EqualTo({"Haustechnik", "Raumbuch"}))

        configs.SelectedIndex = 0
        configs.SelectedIndex = 1
        Dim root As TreeNode = CType(Find("TREE_Gewerke"), TreeView).Nodes(0)
        Assert.That(root.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text), [Is].EqualTo({"Architektur", "Haustechnik"}))
        Dim trades = root.Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode))
        Assert.That(trades.Select(Function(n) n.Text), [Is].EqualTo({"Räume", "Nutzungseinheiten", "Brandmelder"}))
        ' The ticks saved for config 1 ("$CKP1;3;") leave only the item with CfgID 3 ticked.
        Assert.That(trades.Select(Function(n) n.Checked), [Is].EqualTo({False, False, True}))
    End Sub

    <Test>
    Public Sub QueryOfMissingTableGivesNothingWithAnErrorOnlyWhenAsked()
        UseShippedConfigFile()
        Dim lastID As Long = TORTERIOMessaging.MessagesLastID()
        Assert.That(RKVConfigDb.RunQuery("SELECT * FROM %SCHEMA%T_MISSING", False), [Is].Null)
        Assert.That(TORTERIOMessaging.MessagesErrOccured(lastID), [Is].False)
        Assert.That(RKVConfigDb.RunQuery("SELECT * FROM %SCHEMA%T_MISSING", True), [Is].Null)
        Assert.That(TORTERIOMessaging.MessagesErrOccured(lastID), [Is].True)
    End Sub

    <Test>
    Public Sub TopOfTheGivenSqlTakesTheFirstRowsOfItsQueryOrSubquery()
        UseShippedConfigFile()
        Dim names = Function(sql As String) RKVConfigDb.RunQuery(sql).Rows.Cast(Of Data.DataRow).Select(Function(r) r(0)).ToArray
        Assert.That(names("select top 1 CONFIG_NAME from %SCHEMA%T_CONFIG order by CONFIG_NAME"), [Is].EqualTo({"Haustechnik"}))
        ' The limit goes before the subquery's closing parenthesis, not one inside a quoted text.
        Assert.That(names("Select a.CONFIG_NAME from (select top 1 CONFIG_NAME From %SCHEMA%T_CONFIG where CONFIG_NAME <> 'x)' order by CONFIG_NAME DESC) as a"), [Is].EqualTo({"Raumbuch"}))
    End Sub

    <Test>
    Public Sub SchemaOfTheConfigFileReplacesThePlaceholder()
        UseShippedConfigFile()
        Assert.That(RKVConfigDb.RunSkalar("SELECT '%SCHEMA%T_CONFIG'"), [Is].EqualTo("RKV.T_CONFIG"))
        Assert.That(RKVConfigDb.RunSkalar("SELECT COUNT(*) FROM %SCHEMA%T_CONFIG"), [Is].EqualTo(2))
    End Sub

    <Test>
    Public Sub SecondImportEndsTheRowOfTheDeletedRoom()
        UseShippedConfigFile()
        Assert.That(RKVConfigDb.RunNonQuery("DELETE FROM %SCHEMA%T_ITEMS_AREA"), [Is].GreaterThanOrEqualTo(0))
        Dim gewerke As New List(Of RKVBase.RKVGewerkItem) From {New RKVBase.RKVGewerkItem With {.GewerkID = 1}}
        Dim settings As RKVBase.RKVSettings = RKVCurrentSettings.getSharedInstance()
        For Each rooms In {({(0.0, 4.0, 5.0, "R1"), (10.0, 3.0, 3.0, "R2")}), ({(0.0, 4.0, 5.0, "R1")})}
            Dim doc = GeomLibTests.Drawing(rooms)
            Dim res = GeomLibTests.Read(doc)
            Assert.That(RKVImport.setDbEndDatesTemp(doc, gewerke, settings), [Is].True)
            Assert.That(RKVImport.saveGeomToDB(doc, Nothing, res, settings), [Is].True)
            Assert.That(RKVImport.setDbEndDatesUpdate(doc, gewerke, settings), [Is].True)
        Next
        Dim rows = RKVConfigDb.RunQuery("SELECT RKV_ID, END_DATE FROM %SCHEMA%T_ITEMS_AREA ORDER BY RKV_ID").Rows.Cast(Of Data.DataRow)
        Assert.That(rows.Select(Function(r) r("RKV_ID") & "=" & r("END_DATE")), [Is].EqualTo({"R1=", "R2=" & Now.ToString("yyyyMMdd")}))
    End Sub

    <Test>
    Public Sub LoadChangesListsThePendingValueOfTheCurrentDrawing()
        UseShippedConfigFile()
        StartTests.WithDialogsClosed(Sub() RKV_UiMain.RKVInitialize.InitializeValues_UserInterface())
        Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument =
            New Bricscad.ApplicationServices.Document("/plans/EG.dwg", New Teigha.DatabaseServices.Database(True, True), False)
        Dim button As Control = RKV_UiMain.pRKVDoxConn.Controls.Find("cmd_LoadChanges", True)(0)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty})
        Dim grid As DataGridView = RKV_UiMain.pRKVDoxConn.Controls.Find("dgChanges", True)(0)
        Dim rows = CType(grid.DataSource, Data.DataTable).Rows.Cast(Of Data.DataRow)
        Assert.That(rows.Select(Function(r) r("ELEMENT_NAME") & "." & r("PLAN_ATTRIBUTE_NAME") & "=" & r("NEW_VALUE_STRING")), [Is].EqualTo({"RAUMSTEMPEL.RAUMNAME=Besprechung"}))
    End Sub

    <Test>
    Public Sub MdbSelectCancelledKeepsTheConfigFileAndListsTheConfigFilesOfItsFolder()
        StartTests.WithDialogsClosed(Sub()
                                         RKV_UiMain.RKVInitialize.InitializeValues_UserInterface()
                                         ChooseShippedConfigFile()
                                     End Sub)
        Dim second As String = Path.Combine(Path.GetDirectoryName(ShippedConfigFile), "RKV_zweit.sqldef")
        File.Copy(ShippedConfigFile, second, True)
        Try
            Dim button As Control = Find("CMD_RKVConfig_MdbSelect")
            StartTests.WithDialogsClosed(Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(button, {EventArgs.Empty}))
            Dim files As ComboBox = Find("CMB_RKVConfig_MdbFullFileName")
            Assert.That(files.Text, [Is].EqualTo(ShippedConfigFile))
            Assert.That(files.Items.Cast(Of ISHDBCfgFile).Select(Function(f) f.FullFilename), [Is].EquivalentTo({ShippedConfigFile, second}))
        Finally
            File.Delete(second)
        End Try
    End Sub
End Class
