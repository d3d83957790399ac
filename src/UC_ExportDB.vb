Imports TORTERIO.RKV
Imports TORTERIO.TORTERIOTools
Imports System.Xml.Serialization
Imports System.IO
Imports System.Data.OleDb
Imports TORTERIO.RKV.RKVConfigDb
Imports TORTERIO.RKV.RkvExportSettings
Imports Ionic.Zip
Imports System.Xml

Public Class UC_ExportDB

    Private dt_dwgList As DataTable

    Private Sub UC_ExportDB_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Call ImExportCfg.LoadCfgs()
        Me.cmbConfigs.DataSource = ImExportCfg.cfgs
        If My.Settings.RKVImExport_LastCfgName <> String.Empty Then
            ' Collection keys in VB are compared without regard to case.
            If ImExportCfg.cfgs.Contains(My.Settings.RKVImExport_LastCfgName) Then
                Me.cmbConfigs.SelectedItem = ImExportCfg.cfgs(My.Settings.RKVImExport_LastCfgName)
            End If
        End If
        ' The list is read before the config ticks its drawings in it.
        loadDwgData()
        loadcfg()
        FilldwgList(txtFilter.Text)

    End Sub

#Region "Konfiguration"

    Const REP_StructPath As String = "$$STRUCTPATH$$"

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        ' The placeholder text is not a filter. Restoring it on Leave fires this handler, and this
        ' check skips it.
        If txtFilter.Text <> My.Resources.strFilterBox Then
            txtFilter.ForeColor = Color.Black
            FilldwgList(txtFilter.Text)
        End If
    End Sub

    Private Sub txtFilter_Enter(sender As Object, e As EventArgs) Handles txtFilter.Enter
        If txtFilter.Text = My.Resources.strFilterBox Then
            txtFilter.ForeColor = Color.Gray
            txtFilter.SelectionStart = 1
            txtFilter.SelectionLength = 0
            txtFilter.Text = ""
        Else
            txtFilter.ForeColor = If(txtFilter.Text.Length > 0, Color.Black, Color.Gray)
        End If
    End Sub

    Private Sub txtFilter_Leave(sender As Object, e As EventArgs) Handles txtFilter.Leave
        txtFilter.ForeColor = Color.Gray
        txtFilter.BackColor = Color.White
        If txtFilter.Text.Length = 0 Then
            txtFilter.Text = My.Resources.strFilterBox
        End If
    End Sub

    Private Sub picFilter_Click(sender As Object, e As EventArgs) Handles picFilter.Click
        loadDwgData()
        FilldwgList(txtFilter.Text)
    End Sub

    Private Sub loadDwgData()

        Try
            Dim sql As String
            If txtStructPath.Text = String.Empty Then

                sql = "Select distinct DWG_NAME from RKV.T_UEBERNAHME_LOG"
            Else
                ' With a structure path, only names starting with the upper-cased path are listed,
                ' newest first. "%" and "_" in the path act as LIKE wildcards. Without a path,
                ' every distinct name is listed and there is no Datum column.
                sql = "Select   DWG_NAME, max(UEB_DATE + UEB_Time) as Datum from RKV.T_UEBERNAHME_LOG where DWG_NAME like '" + txtStructPath.Text.ToUpper.Replace("'", "''") + "%'
									group by dwg_name
									order by max(UEB_DATE + UEB_Time) desc"
            End If
            ' With no open connection, dt_dwgList keeps its previous table, or Nothing on first
            ' load.
            If RKV.RKVConfigDb.isConnectionOpen Then
                dt_dwgList = RKV.RKVConfigDb.RunQuery(sql, True)
                ' Export and dwgfilename exist only in memory. colExport and col_DwgFilename are
                ' bound to them through DataPropertyName.
                dt_dwgList.Columns.Add("Export", GetType(Boolean))
                dt_dwgList.Columns.Add("dwgfilename", GetType(String))
                For Each dwgrow As DataRow In dt_dwgList.Rows
                    dwgrow.Item("dwgfilename") = Path.GetFileName(dwgrow.Item("DWG_NAME").ToString)
                Next
            End If
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim laden der dwg Dateien.", "UC_ExportDB-->LoadDWGData", ex, TORTERIOMessaging.MsgTypes.Error, False, Nothing)
        End Try

    End Sub


    Private Sub FilldwgList(filter As String)
        Dim selStr As String = filter
        ' The placeholder is dropped here by its literal text, ignoring case, as well as by the
        ' resource check in TextChanged.
        If UCase(selStr) = UCase("Suchtext hier eingeben...") Then selStr = ""
        'funkt nicht, wneN dateiname gleich, und structpath unterschiedlich :) =>DWG_NAME Spalte dazu
        If selStr <> String.Empty Then
            ' In a RowFilter, "*" on both sides makes this a contains match; a typed wildcard or
            ' bracket is taken as itself. The view shares
            ' dt_dwgList's rows, so ticks set while filtered are still seen by Savecfg and the
            ' export.
            selStr = "DWG_NAME like '*" + System.Text.RegularExpressions.Regex.Replace(selStr.Replace("'", "''"), "[\[\]*%]", "[$0]") + "*'"
            Dim dwgView As DataView = New DataView(dt_dwgList, selStr, "DWG_NAME", DataViewRowState.CurrentRows)
            dgMain.DataSource = dwgView
        Else
            dgMain.DataSource = dt_dwgList
        End If
    End Sub


#End Region

    Private Sub txtStructPath_LostFocus(sender As Object, e As EventArgs) Handles txtStructPath.LostFocus

    End Sub
    Private Sub txtStructPath_TextChanged(sender As Object, e As EventArgs) Handles txtStructPath.TextChanged
        Try
            loadDwgData()

            FilldwgList(txtFilter.Text)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmdStructPathOpen_Click(sender As Object, e As EventArgs) Handles cmdStructPathOpen.Click
        Try
            Me.diaStructPath.ShowDialog()
            If Directory.Exists(Me.diaStructPath.SelectedPath) Then
                Me.txtStructPath.Text = Me.diaStructPath.SelectedPath
            End If
            ' The trailing backslash makes structPath.Length cover the separator, so relative
            ' names have no leading "\". Each change to Text fires TextChanged, which reloads the
            ' list again.
            If (Not Me.txtStructPath.Text.EndsWith("\")) Then
                Me.txtStructPath.Text += "\"

            End If
            loadDwgData()
            FilldwgList(txtFilter.Text)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdExpFileOpen_Click(sender As Object, e As EventArgs) Handles cmdExpFileOpen.Click
        Try
            ' Lets the user type the name of a file that does not exist yet.
            Me.diaExpFile.CheckFileExists = False
            Me.diaExpFile.ShowDialog()
            Me.txtExportfile.Text = Me.diaExpFile.FileName
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the three item tables back from the temp folder and lists each non-empty
    ''' DWG_NAME_ISHREPLACED once. StringCollection.Contains compares case-sensitively. Returns
    ''' Nothing after any error.
    ''' </summary>
    Private Function loadDwgsFromXmls() As DataTable
        Try

            Dim tmpExp As String = Path.Combine(My.Application.Info.DirectoryPath, "tempExp")
            Dim dt_ItemsAreaXml As New DataTable
            dt_ItemsAreaXml.ReadXmlSchema(Path.Combine(tmpExp, "T_ITEMS_AREA_Schema.xml"))
            dt_ItemsAreaXml.ReadXml(Path.Combine(tmpExp, "T_ITEMS_AREA.xml"))
            Dim dt_ItemsLineXml As New DataTable
            dt_ItemsLineXml.ReadXmlSchema(Path.Combine(tmpExp, "T_ITEMS_LINE_Schema.xml"))
            dt_ItemsLineXml.ReadXml(Path.Combine(tmpExp, "T_ITEMS_LINE.xml"))
            Dim dt_ItemsPointXml As New DataTable
            dt_ItemsPointXml.ReadXmlSchema(Path.Combine(tmpExp, "T_ITEMS_POINT_Schema.xml"))
            dt_ItemsPointXml.ReadXml(Path.Combine(tmpExp, "T_ITEMS_POINT.xml"))

            Dim dwgList As New Specialized.StringCollection

            Dim dt_Dwgs As New DataTable
            dt_Dwgs.Columns.Add("Export")
            dt_Dwgs.Columns.Add("DWG_NAME")


            If dt_ItemsAreaXml IsNot Nothing AndAlso dt_ItemsAreaXml.Rows.Count > 0 Then

                For Each xmlrow As DataRow In dt_ItemsAreaXml.Rows
                    Dim dwgname As String = xmlrow.Item("DWG_NAME_ISHREPLACED").ToString
                    If dwgname <> String.Empty Then
                        If Not dwgList.Contains(dwgname) Then
                            Dim NewRow As DataRow = dt_Dwgs.NewRow
                            NewRow.Item("DWG_NAME") = dwgname
                            dt_Dwgs.Rows.Add(NewRow)
                            dwgList.Add(dwgname)
                        End If

                    End If

                Next
            End If

            If dt_ItemsLineXml IsNot Nothing AndAlso dt_ItemsLineXml.Rows.Count > 0 Then
                For Each xmlrow As DataRow In dt_ItemsLineXml.Rows
                    Dim dwgname As String = xmlrow.Item("DWG_NAME_ISHREPLACED").ToString

                    If dwgname <> String.Empty Then
                        If Not dwgList.Contains(dwgname) Then
                            Dim NewRow As DataRow = dt_Dwgs.NewRow
                            NewRow.Item("DWG_NAME") = dwgname
                            dt_Dwgs.Rows.Add(NewRow)
                            dwgList.Add(dwgname)
                        End If

                    End If


                Next
            End If

            If dt_ItemsPointXml IsNot Nothing AndAlso dt_ItemsPointXml.Rows.Count > 0 Then
                For Each xmlrow As DataRow In dt_ItemsPointXml.Rows

                    Dim dwgname As String = xmlrow.Item("DWG_NAME_ISHREPLACED").ToString

                    If dwgname <> String.Empty Then
                        If Not dwgList.Contains(dwgname) Then
                            Dim NewRow As DataRow = dt_Dwgs.NewRow
                            NewRow.Item("DWG_NAME") = dwgname
                            dt_Dwgs.Rows.Add(NewRow)
                            dwgList.Add(dwgname)
                        End If

                    End If

                Next

            End If
            Return dt_Dwgs
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function


    Private Sub loadcfg()
        Dim cfg As ImExportCfg = Nothing
        If ImExportCfg.cfgs IsNot Nothing AndAlso ImExportCfg.cfgs.Contains(cmbConfigs.Text) Then
            cfg = ImExportCfg.cfgs.Item(cmbConfigs.Text)
        End If
        If (cfg IsNot Nothing) Then
            txtExportfile.Text = cfg.Expfile
            ' Setting txtStructPath.Text fires TextChanged, which rebuilds dt_dwgList from the
            ' database before the ticks below are applied.
            txtStructPath.Text = cfg.structPath
            chk_incRKVFiles.Checked = cfg.incRKVViewFiles
            chk_IncDwg.Checked = cfg.incdwgFiles
            Me.txt_CusDWGPath.Text = cfg.Cust_DwgPath
            Me.txt_CusRKVViewPath.Text = cfg.Cust_RKVViewPath
            ' Each row gets this configuration's tick, so none is left from an earlier one.
            If dt_dwgList IsNot Nothing Then
                For Each rowdwg As DataRow In dt_dwgList.Rows
                    ' selectedfiles is stored as ";name1;name2;" by Savecfg. Searching for
                    ' ";NAME;" matches whole names only, so "A.DWG" does not hit "XA.DWG". Both
                    ' sides are upper-cased, so the match ignores case.
                    If (cfg.selectedfiles + " ").ToUpper.Contains(";" + rowdwg.Item("DWG_NAME").ToString.ToUpper + ";") Then
                        rowdwg.Item("Export") = True
                    Else
                        rowdwg.Item("Export") = False
                    End If
                Next
            End If
            txtStructPath.Enabled = True
            txtExportfile.Enabled = True
            Me.txt_CusRKVViewPath.Enabled = True
            Me.txt_CusDWGPath.Enabled = True
            Me.cmdExpFileOpen.Enabled = True
            Me.cmdStructPathOpen.Enabled = True
        Else
            Me.txtStructPath.Enabled = True
            Me.txtExportfile.Enabled = True
            Me.txt_CusRKVViewPath.Enabled = True
            Me.txt_CusDWGPath.Enabled = True
            Me.cmdExpFileOpen.Enabled = True
            Me.cmdStructPathOpen.Enabled = True
            Me.txtStructPath.Text = ""
            Me.txtExportfile.Text = ""
            Me.txt_CusDWGPath.Text = ""
            Me.txt_CusRKVViewPath.Text = ""
        End If


    End Sub

    ''' <summary>
    ''' This only changes the configuration object in memory. Nothing is written until SaveCfgs
    ''' runs.
    ''' </summary>
    Private Sub Savecfg()
        Try
            Dim cfg As ImExportCfg = Me.cmbConfigs.SelectedItem
            If (cfg IsNot Nothing) Then
                cfg.Expfile = txtExportfile.Text
                cfg.structPath = txtStructPath.Text
                ' The leading ";" gives every stored name a semicolon on both sides, which
                ' loadcfg's lookup needs.
                cfg.selectedfiles = ";"
                cfg.incdwgFiles = Me.chk_IncDwg.Checked
                cfg.incRKVViewFiles = chk_incRKVFiles.Checked
                cfg.Cust_DwgPath = Me.txt_CusDWGPath.Text
                cfg.Cust_RKVViewPath = Me.txt_CusRKVViewPath.Text
                For Each rowdwg As DataRow In dt_dwgList.Rows
                    ' Export starts as DBNull for rows never ticked, so DBNull counts as not
                    ' selected.
                    If Not TypeOf rowdwg.Item("Export") Is DBNull AndAlso CType(rowdwg.Item("Export"), Boolean) Then
                        cfg.selectedfiles &= rowdwg("DWG_NAME").ToString + ";"
                    End If
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The current edits are saved into the old configuration before the new one is selected.
    ''' </summary>
    Private Sub cmdCfgNew_Click(sender As Object, e As EventArgs) Handles cmdCfgNew.Click
        Try
            Savecfg()

            Dim strCfgName As String = InputBox("Namen eingeben", "Neue Konfiguration", "")
            If ImExportCfg.cfgs Is Nothing Then
                ImExportCfg.cfgs = New Collection
            End If
            If Not ImExportCfg.cfgs.Contains(strCfgName) Then
                Dim cfg As New ImExportCfg
                cfg.Name = strCfgName
                ImExportCfg.cfgs.Add(cfg, cfg.Name)
                Me.cmbConfigs.Sorted = False
                ' Collection raises no change events. Clearing and resetting DataSource is what
                ' makes the list show the new entry.
                Me.cmbConfigs.DataSource = Nothing
                Me.cmbConfigs.DisplayMember = "Name"
                Me.cmbConfigs.DataSource = ImExportCfg.cfgs
                Me.cmbConfigs.SelectedItem = cfg
                Me.cmbConfigs.Text = cfg.Name
                loadcfg()
            Else
                MsgBox("Eine Konfiguration mit diesem Namen ist schon vorhanden", , "Konfiguration schon vorhanden")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmdCfgDelete_Click(sender As Object, e As EventArgs) Handles cmdCfgDelete.Click
        Try
            ' Collection.Remove throws when the key is missing. That lands in the catch below. The
            ' change is not persisted until SaveCfgs.
            ImExportCfg.cfgs.Remove(cmbConfigs.Text)
            Me.cmbConfigs.DataSource = Nothing
            Me.cmbConfigs.DisplayMember = "Name"
            Me.cmbConfigs.DataSource = ImExportCfg.cfgs
            If ImExportCfg.cfgs IsNot Nothing AndAlso ImExportCfg.cfgs.Count > 0 Then

                Me.cmbConfigs.Text = CType(ImExportCfg.cfgs(1), ImExportCfg).Name
            Else
                Me.cmbConfigs.Text = ""
            End If
            loadcfg()
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Es ist ein Fehler beim löschen der Konfiguration aufgetreten", "UC_ExportDB-->cmdCfgNew_Click", ex, TORTERIOMessaging.MsgTypes.Error, False, Nothing)
        End Try
    End Sub


    Private Sub cmdStart_Click(sender As Object, e As EventArgs) Handles cmdStart.Click
        Try

            Savecfg()
            ImExportCfg.SaveCfgs()
            Dim dwgnames As String = ""
            For Each rowdwg As DataRow In dt_dwgList.Rows
                If Not TypeOf rowdwg.Item("Export") Is DBNull AndAlso CType(rowdwg.Item("Export"), Boolean) Then
                    Dim strAdd As String = ""
                    ' UNC paths keep their leading "\\". Other names lose any leading backslashes,
                    ' so "\Proj\a.dwg" becomes "Proj\a.dwg". The list format relies on no name
                    ' containing ";".
                    If rowdwg.Item("DWG_NAME").ToString.StartsWith("\\") Then
                        strAdd = rowdwg.Item("DWG_NAME").ToString
                    Else
                        strAdd = rowdwg.Item("DWG_NAME").ToString.TrimStart("\")
                    End If
                    dwgnames += strAdd + ";"
                End If
            Next
            StartExport(txtExportfile.Text, txt_CusRKVViewPath.Text, txt_CusDWGPath.Text, txtStructPath.Text, chk_IncDwg.Checked, chk_incRKVFiles.Checked, dwgnames)
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten." + vbCrLf + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' All errors are shown here and not rethrown. Callers can only tell success by whether the
    ''' export file exists afterwards.
    ''' </summary>
    Private Shared Sub StartExport(exportfile As String, cusRKVViewPath As String, cusDWGPath As String, structPath As String, incDwg As Boolean, incRKVFiles As Boolean, dwgnames As String)

        Try
            Dim cont As Boolean = True
            If exportfile = String.Empty Then
                MsgBox("Keine Exportdatei angegeben.", MsgBoxStyle.Critical)
                cont = False
            End If

            If cont Then
                ' After the user confirms, the old file is deleted before the export runs. It is
                ' gone even if the export then stops early.
                If System.IO.File.Exists(exportfile) Then
                    Dim res As MsgBoxResult = MsgBox("Ausgabedatei bereits vorhanden. Soll sie ersetzt werden?", MsgBoxStyle.YesNo, "Datei ersetzen?")
                    If res = MsgBoxResult.No Then
                        cont = False
                    Else
                        cont = True
                        File.Delete(exportfile)
                    End If
                End If

                If cont Then
                    doExport(cusRKVViewPath, cusDWGPath, structPath, exportfile, incDwg, incRKVFiles, dwgnames)
                End If

            End If
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten." + vbCrLf + ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes all files first, then the folders. GetDirectories also lists nested folders that
    ''' were already removed with their parent, and the inner catch absorbs those.
    ''' </summary>
    Public Shared Sub CleanTmpDir(folder As String)
        Try
            If Not Directory.Exists(folder) Then
                Directory.CreateDirectory(folder)
            End If
            For Each oldfile As String In Directory.GetFiles(folder, "*", SearchOption.AllDirectories)
                File.Delete(oldfile)
            Next
            For Each olddir As String In Directory.GetDirectories(folder, "*", SearchOption.AllDirectories)
                Try
                    Directory.Delete(olddir, True)
                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' CaseSensitive = False makes the LIKE compare ignore case. Without wildcards in dwgname it
    ''' acts as equality. Returns structpath plus the first match's DWG_NAME, or "" when nothing
    ''' matches.
    ''' </summary>
    Private Function GetPath2Dwg(dwgname As String, table As DataTable, structpath As String) As String
        table.CaseSensitive = False
        Dim dv As DataView = New DataView(table, "DWG_NAME_ISHREPLACED LIKE '" + dwgname + "'", "", DataViewRowState.CurrentRows)
        If dv.Count > 0 Then

            Dim Path2Dwg As String = structpath + dv.ToTable.Rows(0)("DWG_NAME").ToString
            Return Path2Dwg
        End If
        Return ""
    End Function
    Private Shared Sub doExport(cusRKVViewPath As String, cusDWGPath As String, structPath As String, exportfile As String, incDwg As Boolean, incRKVFiles As Boolean, dwgnames As String)
        Dim tmpExp As String = Path.Combine(My.Application.Info.DirectoryPath, "tempExp")
        ' The temp folder is emptied first so that files from an earlier export do not end up in
        ' this archive. It is emptied even when the check below then stops the export.
        CleanTmpDir(tmpExp)
        ' CleanTmpDir swallows all errors. This second check makes a failed creation throw here
        ' instead.
        If Not Directory.Exists(tmpExp) Then Directory.CreateDirectory(tmpExp)
        Dim Exinfo As New ExportInfo
        Exinfo.CustomerDWFPath = cusRKVViewPath
        Exinfo.CustomerDWGPath = cusDWGPath
        If dwgnames.Trim = String.Empty Then
            MsgBox("Keine Dateien zum Export gewählt", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Dim sql As String
        Dim SelDwgtable_Area, SelDwgtable_Point As New DataTable
        Dim SelDwgtable_Line As New DataTable
        Dim SelDwgtable_Drawing As New DataTable


        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_AREA", dwgnames)
        SelDwgtable_Area = RKVConfigDb.RunQuery(sql, True)
        ' DataColumn expressions count substring positions from 1, so starting at
        ' structPath.Length + 1 cuts the structure path off the full name. For example, structPath
        ' "C:\Proj\" (8 characters) and DWG_NAME_FULL "C:\Proj\A\x.dwg" give "A\x.dwg". The 1000
        ' only caps the length. The same expression is set on every exported table.
        SelDwgtable_Area.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & structPath.Length + 1 & ",1000)"
        SelDwgtable_Area.TableName = "T_ITEMS_AREA"
        SelDwgtable_Area.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_AREA_Schema.xml"))
        SelDwgtable_Area.WriteXml(Path.Combine(tmpExp, "T_ITEMS_AREA.xml"))

        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_POINT", dwgnames)
        SelDwgtable_Point = RKVConfigDb.RunQuery(sql, True)
        SelDwgtable_Point.TableName = "T_ITEMS_POINT"
        SelDwgtable_Point.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & structPath.Length + 1 & ",1000)"
        SelDwgtable_Point.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_POINT_Schema.xml"))
        SelDwgtable_Point.WriteXml(Path.Combine(tmpExp, "T_ITEMS_POINT.xml"))

        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_LINE", dwgnames)
        SelDwgtable_Line = RKVConfigDb.RunQuery(sql, True)
        SelDwgtable_Line.TableName = "T_ITEMS_LINE"
        SelDwgtable_Line.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & structPath.Length + 1 & ",1000)"
        SelDwgtable_Line.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_LINE_Schema.xml"))
        SelDwgtable_Line.WriteXml(Path.Combine(tmpExp, "T_ITEMS_LINE.xml"))

        ' Failures for the log table are swallowed, so the archive may lack its XML. Failures for
        ' area, point and line go up to StartExport, and no archive is saved.
        Try
            sql = GetSQLUebernahme("%SCHEMA%T_UEBERNAHME_LOG", dwgnames)
            SelDwgtable_Line = RKVConfigDb.RunQuery(sql, True)
            SelDwgtable_Line.TableName = "T_UEBERNAHME_LOG"
            SelDwgtable_Line.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & structPath.Length + 1 & ",1000)"
            SelDwgtable_Line.WriteXmlSchema(Path.Combine(tmpExp, "T_UEBERNAHME_LOG_Schema.xml"))
            SelDwgtable_Line.WriteXml(Path.Combine(tmpExp, "T_UEBERNAHME_LOG.xml"))
        Catch ex As Exception
        End Try

        ' Swallowed the same way as the log table. This query has no END_DATE condition, so ended
        ' rows are exported too.
        Try
            sql = GetSQLByTableAndDwgsOhneEndDate("%SCHEMA%T_ITEMS_GEOM", dwgnames)
            SelDwgtable_Line = RKVConfigDb.RunQuery(sql, True)
            SelDwgtable_Line.TableName = "T_ITEMS_GEOM"
            SelDwgtable_Line.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & structPath.Length + 1 & ",1000)"
            SelDwgtable_Line.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_GEOM_Schema.xml"))
            SelDwgtable_Line.WriteXml(Path.Combine(tmpExp, "T_ITEMS_GEOM.xml"))
        Catch ex As Exception

        End Try


        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_DRAWING_REF", dwgnames)
        SelDwgtable_Drawing = RKVConfigDb.RunQuery(sql, True)

        ' Only this table is checked for Nothing before use.
        If SelDwgtable_Drawing IsNot Nothing Then
            SelDwgtable_Drawing.TableName = "T_ITEMS_DRAWING_REF"
            SelDwgtable_Drawing.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & structPath.Length + 1 & ",1000)"
            SelDwgtable_Drawing.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_DRAWING_REF_Schema.xml"))
            SelDwgtable_Drawing.WriteXml(Path.Combine(tmpExp, "T_ITEMS_DRAWING_REF.xml"))
        End If

        ' The trailing ";" leaves an empty last element. The loops below skip it.
        Dim dwgs As String() = dwgnames.Split(";")

        Dim dwgnameRel As String = ""

        If incDwg Then
            Dim tmpDwgFolder As String = Path.Combine(tmpExp, "dwg")

            If Not Directory.Exists(tmpDwgFolder) Then
                Directory.CreateDirectory(tmpDwgFolder)
            End If


            For Each dwg As String In dwgs

                If dwg <> String.Empty Then
                    If dwg.Length > structPath.Length Then


                        ' This assumes dwg begins with structPath, which loadDwgData's prefix
                        ' query provides. Names no longer than structPath are skipped and do not
                        ' go into DWGFilesRel.
                        Dim relPath As String = dwg.Substring(structPath.Length)
                        ' With no structure path, or one without its closing separator, the rest is still rooted; its root goes.
                        relPath = relPath.Substring(Path.GetPathRoot(relPath).Length)
                        dwgnameRel += relPath + ";"
                        ' dwg is a full path here. Path.Combine returns a rooted second argument
                        ' unchanged, so srcdwg is dwg itself. For example, "C:\Proj\A\x.dwg" stays
                        ' as it is, and relPath is "A\x.dwg".
                        Dim srcdwg As String = Path.Combine(structPath, dwg)
                        If System.IO.File.Exists(srcdwg) Then
                            Dim targetDwg As String = Path.Combine(tmpDwgFolder, relPath)
                            Dim targetDir As String = Path.GetDirectoryName(targetDwg)
                            If Not Directory.Exists(targetDir) Then
                                Directory.CreateDirectory(targetDir)
                            End If
                            If Not System.IO.File.Exists(targetDwg) Then
                                System.IO.File.Copy(srcdwg, targetDwg)
                            Else
                                TORTERIOMessaging.MessageAdd("Datei schon vorhanden. (" + dwg + ")", "FImportExportDB-->Export", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                            End If
                        Else
                            TORTERIOMessaging.MessageAdd("Datei nicht vorhanden. (" + dwg + ")", "FImportExportDB-->Export", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                        End If
                    End If
                End If
            Next


        End If
        ' This stays empty when drawing files are not included.
        Exinfo.DWGFilesRel = dwgnameRel
        If incRKVFiles Then
            Dim tmpDwfFolder As String = Path.Combine(tmpExp, "RKVView")
            If Not Directory.Exists(tmpDwfFolder) Then
                Directory.CreateDirectory(tmpDwfFolder)
            End If
            For Each dwg As String In dwgs
                If dwg.Trim <> String.Empty Then

                    ' The inner query takes the newest log row for this drawing, by date then
                    ' time. The join brings back every row sharing that name, date and time, so
                    ' dwfTable can have several rows. The name compare ignores case through Upper.
                    Dim sqldwf As String = "Select RKV.T_UEBERNAHME_LOG.DWF_NAME from (select top 1 [DWG_NAME],DWF_NAME, UEB_Date,UEB_TIME From RKV.T_UEBERNAHME_LOG where Upper(DWG_NAME) ='" + dwg.ToUpper.Replace("'", "''") + "' order by UEB_Date DESC, UEB_TIME DESC) as a " +
                    "Join RKV.T_UEBERNAHME_LOG on T_UeberNAHME_Log.DWG_NAME=a.dwg_name And  " +
                        "T_UeberNAHME_Log.ueb_date=a.ueb_date And  " +
                       "T_UeberNAHME_Log.ueb_time=a.ueb_time"


                    Dim dwfTable As DataTable = RKVConfigDb.RunQuery(sqldwf, True)

                    Dim dwfname As String = Path.GetFileNameWithoutExtension(dwg)


                    ' Only the top level of the configured output directory is searched, as the
                    ' checkbox tooltip says.
                    For Each dwffile As String In Directory.GetFiles(RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory)
                        Dim cont As Boolean = False
                        ' VB Like with a trailing "*" is a prefix match on the upper-cased name.
                        ' Drawing "x.dwg" selects "X.dwf", "X_1.xml" and also "XY.dwf". The
                        ' characters "[", "?" and "#" in a name act as pattern characters.
                        If Path.GetFileNameWithoutExtension(dwffile).ToUpper Like dwfname.ToUpper + "*" Then
                            cont = True
                        End If
                        ' A file is also taken when its name starts with a DWF_NAME from the
                        ' newest log entry, so renamed viewer files are found too.
                        For Each dwfrow As DataRow In dwfTable.Rows
                            If dwfrow.Item("DWF_Name").ToString <> String.Empty Then
                                If Path.GetFileNameWithoutExtension(dwffile).ToUpper Like dwfrow.Item("DWF_NAME").ToString.ToUpper + "*" Then
                                    cont = True
                                End If
                            End If

                        Next
                        If cont Then
                            ' Files are copied flat by file name. When two source files share a
                            ' name, the first one copied is kept and the later one only logs a
                            ' warning.
                            Dim targetDwf As String = Path.Combine(tmpDwfFolder, Path.GetFileName(dwffile))
                            If Not System.IO.File.Exists(targetDwf) Then
                                System.IO.File.Copy(dwffile, targetDwf)
                            Else
                                TORTERIOMessaging.MessageAdd("Datei schon vorhanden. (" + dwffile + ")", "FImportExportDB-->Export", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                            End If

                        End If

                    Next

                End If
            Next
        End If

        Dim xmlexportpath As String = Path.Combine(tmpExp, "Exportinfo.xml")
        Dim writer As XmlSerializer = New XmlSerializer(GetType(ExportInfo), New XmlRootAttribute)
        ' The writer is closed before zipping, so Exportinfo.xml is complete on disk when
        ' AddDirectory reads it.
        Dim file As New StreamWriter(xmlexportpath)
        writer.Serialize(file, Exinfo)
        file.Flush()
        file.Close()

        Dim zips As New ZipFile
        ' DotNetZip puts the folder's contents at the archive root, not inside a "tempExp" folder.
        ' The whole temp folder is packed, including anything CleanTmpDir could not delete.
        zips.AddDirectory(tmpExp)

        zips.Save(exportfile)
    End Sub

    Private Sub doExportFromControls()

        Dim tmpExp As String = Path.Combine(My.Application.Info.DirectoryPath, "tempExp")

        CleanTmpDir(tmpExp)

        If Not Directory.Exists(tmpExp) Then Directory.CreateDirectory(tmpExp)

        Dim Exinfo As New ExportInfo
        Exinfo.CustomerDWFPath = Me.txt_CusRKVViewPath.Text
        Exinfo.CustomerDWGPath = Me.txt_CusDWGPath.Text
        Dim dwgnames As String = ""
        For Each rowdwg As DataRow In dt_dwgList.Rows
            If Not TypeOf rowdwg.Item("Export") Is DBNull AndAlso CType(rowdwg.Item("Export"), Boolean) Then
                Dim strAdd As String = ""
                If rowdwg.Item("DWG_NAME").ToString.StartsWith("\\") Then
                    strAdd = rowdwg.Item("DWG_NAME").ToString
                Else
                    strAdd = rowdwg.Item("DWG_NAME").ToString.TrimStart("\")
                End If
                dwgnames += strAdd + ";"
            End If
        Next
        If dwgnames.Trim = String.Empty Then
            MsgBox("Keine Dateien zum Export gewählt", MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Dim sql As String
        Dim SelDwgtable_Area, SelDwgtable_Point As New DataTable
        Dim SelDwgtable_Line As New DataTable
        Dim SelDwgtable_Drawing As New DataTable


        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_AREA", dwgnames)
        SelDwgtable_Area = RKVConfigDb.RunQuery(sql, True)
        SelDwgtable_Area.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & txtStructPath.Text.Length + 1 & ",1000)"
        SelDwgtable_Area.TableName = "T_ITEMS_AREA"
        SelDwgtable_Area.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_AREA_Schema.xml"))
        SelDwgtable_Area.WriteXml(Path.Combine(tmpExp, "T_ITEMS_AREA.xml"))

        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_POINT", dwgnames)
        SelDwgtable_Point = RKVConfigDb.RunQuery(sql, True)
        SelDwgtable_Point.TableName = "T_ITEMS_POINT"
        SelDwgtable_Point.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & txtStructPath.Text.Length + 1 & ",1000)"
        SelDwgtable_Point.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_POINT_Schema.xml"))
        SelDwgtable_Point.WriteXml(Path.Combine(tmpExp, "T_ITEMS_POINT.xml"))

        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_LINE", dwgnames)
        SelDwgtable_Line = RKVConfigDb.RunQuery(sql, True)
        SelDwgtable_Line.TableName = "T_ITEMS_LINE"
        SelDwgtable_Line.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & txtStructPath.Text.Length + 1 & ",1000)"
        SelDwgtable_Line.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_LINE_Schema.xml"))
        SelDwgtable_Line.WriteXml(Path.Combine(tmpExp, "T_ITEMS_LINE.xml"))

        sql = GetSQLByTableAndDwgs("%SCHEMA%T_ITEMS_DRAWING_REF", dwgnames)
        SelDwgtable_Drawing = RKVConfigDb.RunQuery(sql, True)

        If SelDwgtable_Drawing IsNot Nothing Then
            SelDwgtable_Drawing.TableName = "T_ITEMS_DRAWING_REF"
            SelDwgtable_Drawing.Columns("DWG_NAME_REL").Expression = "substring(DWG_NAME_FULL," & txtStructPath.Text.Length + 1 & ",1000)"
            SelDwgtable_Drawing.WriteXmlSchema(Path.Combine(tmpExp, "T_ITEMS_DRAWING_REF_Schema.xml"))
            SelDwgtable_Drawing.WriteXml(Path.Combine(tmpExp, "T_ITEMS_DRAWING_REF.xml"))
        End If


        Dim dwgs As String() = dwgnames.Split(";")

        Dim dwgnameRel As String = ""

        If chk_IncDwg.Checked Then
            Dim tmpDwgFolder As String = Path.Combine(tmpExp, "dwg")

            If Not Directory.Exists(tmpDwgFolder) Then
                Directory.CreateDirectory(tmpDwgFolder)
            End If


            For Each dwg As String In dwgs

                If dwg <> String.Empty Then
                    If dwg.Length > txtStructPath.Text.Length Then


                        Dim relPath As String = dwg.Substring(txtStructPath.Text.Length)
                        ' With no structure path, or one without its closing separator, the rest is still rooted; its root goes.
                        relPath = relPath.Substring(Path.GetPathRoot(relPath).Length)
                        dwgnameRel += relPath + ";"
                        Dim srcdwg As String = Path.Combine(txtStructPath.Text, dwg)
                        If System.IO.File.Exists(srcdwg) Then
                            Dim targetDwg As String = Path.Combine(tmpDwgFolder, relPath)
                            Dim targetDir As String = Path.GetDirectoryName(targetDwg)
                            If Not Directory.Exists(targetDir) Then
                                Directory.CreateDirectory(targetDir)
                            End If
                            If Not System.IO.File.Exists(targetDwg) Then
                                System.IO.File.Copy(srcdwg, targetDwg)
                            Else
                                TORTERIOMessaging.MessageAdd("Datei schon vorhanden. (" + dwg + ")", "FImportExportDB-->Export", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                            End If
                        Else
                            TORTERIOMessaging.MessageAdd("Datei nicht vorhanden. (" + dwg + ")", "FImportExportDB-->Export", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                        End If
                    End If
                End If
            Next


        End If
        Exinfo.DWGFilesRel = dwgnameRel
        If chk_incRKVFiles.Checked Then
            Dim tmpDwfFolder As String = Path.Combine(tmpExp, "RKVView")
            If Not Directory.Exists(tmpDwfFolder) Then
                Directory.CreateDirectory(tmpDwfFolder)
            End If
            For Each dwg As String In dwgs
                If dwg.Trim <> String.Empty Then

                    Dim dwfname As String = Path.GetFileNameWithoutExtension(dwg)


                    For Each dwffile As String In Directory.GetFiles(RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory)
                        If Path.GetFileNameWithoutExtension(dwffile).ToUpper Like dwfname.ToUpper + "*" Then
                            Dim targetDwf As String = Path.Combine(tmpDwfFolder, Path.GetFileName(dwffile))
                            If Not System.IO.File.Exists(targetDwf) Then
                                System.IO.File.Copy(dwffile, targetDwf)
                            Else
                                TORTERIOMessaging.MessageAdd("Datei schon vorhanden. (" + dwffile + ")", "FImportExportDB-->Export", Nothing, TORTERIOMessaging.MsgTypes.Warning, False, Nothing)
                            End If

                        End If
                    Next

                End If
            Next
        End If

        Dim xmlexportpath As String = Path.Combine(tmpExp, "Exportinfo.xml")
        Dim writer As XmlSerializer = New XmlSerializer(GetType(ExportInfo), New XmlRootAttribute)
        Dim file As New StreamWriter(xmlexportpath)
        writer.Serialize(file, Exinfo)
        file.Flush()
        file.Close()

        Dim zips As New ZipFile
        zips.AddDirectory(tmpExp)

        zips.Save(Me.txtExportfile.Text)
    End Sub

    ''' <summary>
    ''' This builds an IN list from the ";" list. For example, "a.dwg;b.dwg;" gives "'a.dwg',
    ''' 'b.dwg'": empty parts are skipped, quotes are doubled, and the final comma is dropped after
    ''' the trim. Callers reach it only with a non-blank list.
    ''' </summary>
    Private Shared Function GetSQLByTableAndDwgs(tablename As String, dwgnames As String) As String
        Dim dwgs As String() = dwgnames.Split(";")
        Dim part As String = ""

        For Each dwg As String In dwgs
            If dwg <> String.Empty Then
                part += "'" + dwg.Replace("'", "''") + "', "
            End If
        Next
        part = part.Trim
        If part.EndsWith(",") Then
            part = part.Substring(0, part.Length - 1)
        End If
        ' Only rows whose END_DATE, joined with '', equals '' are selected. DWG_NAME_FULL and an
        ' empty DWG_NAME_REL are added for the expression set after the query.
        Dim sql As String = "Select *,DWG_NAME as DWG_NAME_FULL, '' as DWG_NAME_REL from  " + tablename + " where (END_DATE " + RKVConfigDb.StringAndOperator + " '')='' and DWG_NAME IN (" + part + ")"

        Return sql
    End Function
    Private Shared Function GetSQLByTableAndDwgsOhneEndDate(tablename As String, dwgnames As String) As String
        Dim dwgs As String() = dwgnames.Split(";")
        Dim part As String = ""

        For Each dwg As String In dwgs
            If dwg <> String.Empty Then
                part += "'" + dwg.Replace("'", "''") + "', "
            End If
        Next
        part = part.Trim
        If part.EndsWith(",") Then
            part = part.Substring(0, part.Length - 1)
        End If
        Dim sql As String = "Select *,DWG_NAME as DWG_NAME_FULL, '' as DWG_NAME_REL from  " + tablename + " where DWG_NAME IN (" + part + ")"

        Return sql
    End Function
    ''' <summary>
    ''' Returns, for each drawing, the log rows at its newest date plus time. Rows sharing that
    ''' timestamp all come back.
    ''' </summary>
    Private Shared Function GetSQLUebernahme(tablename As String, dwgnames As String) As String
        Dim dwgs As String() = dwgnames.Split(";")
        Dim part As String = ""

        For Each dwg As String In dwgs
            If dwg <> String.Empty Then
                part += "'" + dwg.Replace("'", "''") + "', "
            End If
        Next
        part = part.Trim
        If part.EndsWith(",") Then
            part = part.Substring(0, part.Length - 1)
        End If
        Dim sql As String = "
  select rkv.T_UEBERNAHME_LOG.*,rkv.T_UEBERNAHME_LOG.DWG_NAME as DWG_NAME_FULL, '' as DWG_NAME_REL from(
  select MAX(ueb_date + UEB_TIME) as DateTim, DWG_NAME from rkv.T_UEBERNAHME_LOG
  where DWG_NAME in (" + part + ")
  group by DWG_NAME) a
  left join rkv.T_UEBERNAHME_LOG on a.DateTim=(rkv.T_UEBERNAHME_LOG.UEB_DATE+rkv.T_UEBERNAHME_LOG.UEB_TIME) AND a.DWG_NAME=rkv.T_UEBERNAHME_LOG.DWG_NAME"

        Return sql
    End Function


    ''' <summary>
    ''' Both events call loadcfg, so one selection change can load the configuration twice.
    ''' </summary>
    Private Sub cmbConfigs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbConfigs.SelectedIndexChanged
        loadcfg()
    End Sub

    Private Sub cmbConfigs_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbConfigs.SelectedValueChanged
        loadcfg()
    End Sub

    ''' <summary>
    ''' Only rows shown in the grid are ticked, so with a filter set, hidden rows keep their state.
    ''' </summary>
    Private Sub cmd_SelectAll_Click(sender As Object, e As EventArgs) Handles cmd_SelectAll.Click
        Try
            If Me.dgMain.DataSource IsNot Nothing AndAlso Me.dgMain.RowCount > 0 Then
                For Each row As DataGridViewRow In Me.dgMain.Rows
                    row.Cells("colExport").Value = True
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Private Sub cmd_DeselectAll_Click(sender As Object, e As EventArgs) Handles cmd_DeselectAll.Click
        Try
            If Me.dgMain.DataSource IsNot Nothing AndAlso Me.dgMain.RowCount > 0 Then
                For Each row As DataGridViewRow In Me.dgMain.Rows
                    row.Cells("colExport").Value = False
                Next
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike Start, this does not save the configuration first.
    ''' </summary>
    Private Sub cmdCloud_Click(sender As Object, e As EventArgs) Handles cmdCloud.Click
        Try
            Dim dwgnames As String = ""
            For Each rowdwg As DataRow In dt_dwgList.Rows
                If Not TypeOf rowdwg.Item("Export") Is DBNull AndAlso CType(rowdwg.Item("Export"), Boolean) Then
                    Dim strAdd As String = ""
                    If rowdwg.Item("DWG_NAME").ToString.StartsWith("\\") Then
                        strAdd = rowdwg.Item("DWG_NAME").ToString
                    Else
                        strAdd = rowdwg.Item("DWG_NAME").ToString.TrimStart("\")
                    End If
                    dwgnames += strAdd + ";"
                End If
            Next
            CloudExport(txtExportfile.Text, txt_CusRKVViewPath.Text, txt_CusDWGPath.Text, txtStructPath.Text, chk_IncDwg.Checked, chk_incRKVFiles.Checked, dwgnames)
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten." + vbCrLf + ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Public Shared Sub CloudExport(exportfile As String, cusRKVViewPath As String, cusDWGPath As String, structPath As String, incDwg As Boolean, incRKVFiles As Boolean, dwgnames As String)
        Try
            If exportfile = String.Empty Then
                ' With no file given, a name like "yyyyMMdd_HHmm_RKVExport.RKVExp" is built in the
                ' temp folder. GetTempPath ends with a backslash, so plain concatenation works.
                ' Two exports within the same minute get the same name, and StartExport then asks
                ' whether to replace the file.
                exportfile = IO.Path.GetTempPath + Now.ToString("yyyyMMdd_HHmm") + "_RKVExport.RKVExp"
            End If
            Dim oldWrite As Date = File.GetLastWriteTimeUtc(exportfile)
            StartExport(exportfile, cusRKVViewPath, cusDWGPath, structPath, incDwg, incRKVFiles, dwgnames)
            ' StartExport reports its own errors, so a file written by it is taken as the sign
            ' that the export worked; an old file the user kept is not uploaded.
            If File.Exists(exportfile) AndAlso File.GetLastWriteTimeUtc(exportfile) <> oldWrite Then
                If CloudServices.CloudServices.CurrentUser IsNot Nothing Then
                    Dim filename As String = IO.Path.GetFileName(exportfile)
                    Dim Appname As String = "RKV Übernahme"

                    Dim csService As CloudServices.CloudServices = New CloudServices.CloudServices(CloudServices.CloudServices.CurrentUser.URL)
                    Dim CloudData As String() = CloudServices.Dialogs.GetSaveDialog(csService, CloudServices.CloudServices.CurrentUser.UserName, CloudServices.CloudServices.CurrentUser.Password, Nothing, _
                                                       filename, Appname, "Exportieren")

                    If CloudData Is Nothing Then
                        MsgBox("Es konnte keine Verbindung zu den CloudServices hergestellt werden, überprüfen Sie Ihre Einstellungen!", MsgBoxStyle.Exclamation)
                        Exit Sub
                    End If
                    ' The dialog returns four strings: sub path, sub directory, client, and the
                    ' advanced flag as text.
                    Dim subpath As String = CloudData(0)
                    Dim subdir As String = CloudData(1)
                    Dim Client As String = CloudData(2)
                    Dim isAdvanced As String = CloudData(3)

                    ' The upload happens only when the flag text is exactly "True". Any other
                    ' value ends without an upload and without a message.
                    If isAdvanced = "True" Then
                        If Client Is Nothing OrElse String.IsNullOrWhiteSpace(Client) Then
                            MsgBox("Es wurde keine HID ausgewählt!", MsgBoxStyle.Exclamation)
                            Exit Sub
                        Else
                            ' The whole archive is read into memory before the upload.
                            Dim filedata = File.ReadAllBytes(exportfile)
                            csService.Login(CloudServices.CloudServices.CurrentUser.UserName, CloudServices.CloudServices.CurrentUser.Password, "")
                            Dim res = csService.UploadFile(filedata, Client, subpath, subdir, CloudServices.ClientFormFactory.ACAD, CloudServices.ClientPlatform.WindowsNT)
                            ' Only -1 counts as failure. Any other return value is reported as
                            ' success.
                            If Not res = -1 Then
                                MsgBox("Die Daten wurden erfolgreich exportiert.", MsgBoxStyle.Information)
                            Else
                                MsgBox("Der Export ist fehlgeschlagen!", MsgBoxStyle.Exclamation)
                            End If
                        End If
                    End If
                Else
                    MsgBox("Es konnte keine Verbindung zu den CloudServices hergestellt werden, überprüfen Sie Ihre Einstellungen!", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Else
                MsgBox("Es wurden keine Daten zum Exportieren in die Cloud gefunden!", MsgBoxStyle.Exclamation)
            End If
        Catch ex As Exception
            MsgBox("Es ist ein Fehler beim Exportieren aufgetreten." + vbCrLf + ex.ToString, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
