<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class UC_ExportDB
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_ExportDB))
        Me.chk_IncDwg = New System.Windows.Forms.CheckBox()
        Me.chk_incRKVFiles = New System.Windows.Forms.CheckBox()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.diaStructPath = New System.Windows.Forms.FolderBrowserDialog()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.diaExpFile = New System.Windows.Forms.OpenFileDialog()
        Me.picFilter = New System.Windows.Forms.PictureBox()
        Me.dgMain = New System.Windows.Forms.DataGridView()
        Me.colExport = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.col_DwgFilename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgDWGName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ttStandard = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdCfgNew = New System.Windows.Forms.Button()
        Me.cmdCfgDelete = New System.Windows.Forms.Button()
        Me.cmbConfigs = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txt_CusDWGPath = New System.Windows.Forms.TextBox()
        Me.txt_CusRKVViewPath = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtExportfile = New System.Windows.Forms.TextBox()
        Me.txtStructPath = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdExpFileOpen = New System.Windows.Forms.Button()
        Me.cmdStructPathOpen = New System.Windows.Forms.Button()
        Me.cmd_DeselectAll = New System.Windows.Forms.Button()
        Me.cmd_SelectAll = New System.Windows.Forms.Button()
        Me.cmdCloud = New System.Windows.Forms.Button()
        CType(Me.picFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chk_IncDwg
        '
        Me.chk_IncDwg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_IncDwg.AutoSize = True
        Me.chk_IncDwg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_IncDwg.Location = New System.Drawing.Point(4, 734)
        Me.chk_IncDwg.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_IncDwg.Name = "chk_IncDwg"
        Me.chk_IncDwg.Size = New System.Drawing.Size(220, 21)
        Me.chk_IncDwg.TabIndex = 41
        Me.chk_IncDwg.Text = "AutoCAD Dateien einschließen"
        Me.chk_IncDwg.UseVisualStyleBackColor = True
        '
        'chk_incRKVFiles
        '
        Me.chk_incRKVFiles.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_incRKVFiles.AutoSize = True
        Me.chk_incRKVFiles.Checked = True
        Me.chk_incRKVFiles.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chk_incRKVFiles.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chk_incRKVFiles.Location = New System.Drawing.Point(4, 705)
        Me.chk_incRKVFiles.Margin = New System.Windows.Forms.Padding(4)
        Me.chk_incRKVFiles.Name = "chk_incRKVFiles"
        Me.chk_incRKVFiles.Size = New System.Drawing.Size(225, 21)
        Me.chk_incRKVFiles.TabIndex = 40
        Me.chk_incRKVFiles.Text = "RKV-View Dateien einschließen"
        Me.ttStandard.SetToolTip(Me.chk_incRKVFiles, "dwf und xml Dateien welche zur Anzeige in RKV-View benötigt werden werden in den " &
        "Export integriert" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Achtung: Dateien werden nur im Exportverzeichnis gesucht)")
        Me.chk_incRKVFiles.UseVisualStyleBackColor = True
        '
        'cmdStart
        '
        Me.cmdStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdStart.Location = New System.Drawing.Point(541, 726)
        Me.cmdStart.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.Size = New System.Drawing.Size(100, 28)
        Me.cmdStart.TabIndex = 39
        Me.cmdStart.Text = "S T A R T"
        Me.cmdStart.UseVisualStyleBackColor = True
        '
        'txtFilter
        '
        Me.txtFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilter.ForeColor = System.Drawing.Color.Gray
        Me.txtFilter.Location = New System.Drawing.Point(379, 224)
        Me.txtFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(233, 26)
        Me.txtFilter.TabIndex = 37
        Me.txtFilter.Text = "Suchtext hier eingeben..."
        '
        'diaExpFile
        '
        Me.diaExpFile.DefaultExt = "RKVExp"
        Me.diaExpFile.FileName = "Export"
        Me.diaExpFile.Filter = "RKV-Export Dateien|*.RKVExp"
        '
        'picFilter
        '
        Me.picFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picFilter.BackColor = System.Drawing.Color.WhiteSmoke
        Me.picFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picFilter.Image = CType(resources.GetObject("picFilter.Image"), System.Drawing.Image)
        Me.picFilter.Location = New System.Drawing.Point(612, 224)
        Me.picFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.picFilter.Name = "picFilter"
        Me.picFilter.Size = New System.Drawing.Size(29, 27)
        Me.picFilter.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picFilter.TabIndex = 38
        Me.picFilter.TabStop = False
        '
        'dgMain
        '
        Me.dgMain.AllowUserToAddRows = False
        Me.dgMain.AllowUserToDeleteRows = False
        Me.dgMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgMain.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgMain.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colExport, Me.col_DwgFilename, Me.dgDWGName})
        Me.dgMain.Location = New System.Drawing.Point(4, 258)
        Me.dgMain.Margin = New System.Windows.Forms.Padding(4)
        Me.dgMain.Name = "dgMain"
        Me.dgMain.RowHeadersWidth = 51
        Me.dgMain.Size = New System.Drawing.Size(637, 439)
        Me.dgMain.TabIndex = 36
        '
        'colExport
        '
        Me.colExport.DataPropertyName = "Export"
        Me.colExport.HeaderText = "Export"
        Me.colExport.MinimumWidth = 6
        Me.colExport.Name = "colExport"
        Me.colExport.Width = 50
        '
        'col_DwgFilename
        '
        Me.col_DwgFilename.DataPropertyName = "dwgfilename"
        Me.col_DwgFilename.HeaderText = "Dwg Name"
        Me.col_DwgFilename.MinimumWidth = 6
        Me.col_DwgFilename.Name = "col_DwgFilename"
        Me.col_DwgFilename.ReadOnly = True
        Me.col_DwgFilename.Width = 125
        '
        'dgDWGName
        '
        Me.dgDWGName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgDWGName.DataPropertyName = "DWG_NAME"
        Me.dgDWGName.HeaderText = "Dwg-Fullname"
        Me.dgDWGName.MinimumWidth = 6
        Me.dgDWGName.Name = "dgDWGName"
        Me.dgDWGName.Width = 126
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Konfiguration"
        Me.Label1.Visible = False
        '
        'cmdCfgNew
        '
        Me.cmdCfgNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCfgNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCfgNew.Location = New System.Drawing.Point(433, 4)
        Me.cmdCfgNew.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCfgNew.Name = "cmdCfgNew"
        Me.cmdCfgNew.Size = New System.Drawing.Size(100, 28)
        Me.cmdCfgNew.TabIndex = 27
        Me.cmdCfgNew.Text = "Neu"
        Me.cmdCfgNew.UseVisualStyleBackColor = True
        Me.cmdCfgNew.Visible = False
        '
        'cmdCfgDelete
        '
        Me.cmdCfgDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCfgDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCfgDelete.Location = New System.Drawing.Point(541, 4)
        Me.cmdCfgDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCfgDelete.Name = "cmdCfgDelete"
        Me.cmdCfgDelete.Size = New System.Drawing.Size(100, 28)
        Me.cmdCfgDelete.TabIndex = 25
        Me.cmdCfgDelete.Text = "Löschen"
        Me.cmdCfgDelete.UseVisualStyleBackColor = True
        Me.cmdCfgDelete.Visible = False
        '
        'cmbConfigs
        '
        Me.cmbConfigs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbConfigs.DisplayMember = "Name"
        Me.cmbConfigs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbConfigs.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.cmbConfigs.FormattingEnabled = True
        Me.cmbConfigs.Location = New System.Drawing.Point(129, 2)
        Me.cmbConfigs.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbConfigs.Name = "cmbConfigs"
        Me.cmbConfigs.Size = New System.Drawing.Size(295, 28)
        Me.cmbConfigs.TabIndex = 24
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txt_CusDWGPath)
        Me.GroupBox1.Controls.Add(Me.txt_CusRKVViewPath)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 124)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(633, 92)
        Me.GroupBox1.TabIndex = 42
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Kundendaten"
        Me.GroupBox1.Visible = False
        '
        'txt_CusDWGPath
        '
        Me.txt_CusDWGPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_CusDWGPath.Enabled = False
        Me.txt_CusDWGPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.txt_CusDWGPath.Location = New System.Drawing.Point(136, 58)
        Me.txt_CusDWGPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_CusDWGPath.Name = "txt_CusDWGPath"
        Me.txt_CusDWGPath.Size = New System.Drawing.Size(488, 26)
        Me.txt_CusDWGPath.TabIndex = 36
        '
        'txt_CusRKVViewPath
        '
        Me.txt_CusRKVViewPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_CusRKVViewPath.Enabled = False
        Me.txt_CusRKVViewPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.txt_CusRKVViewPath.Location = New System.Drawing.Point(136, 23)
        Me.txt_CusRKVViewPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txt_CusRKVViewPath.Name = "txt_CusRKVViewPath"
        Me.txt_CusRKVViewPath.Size = New System.Drawing.Size(488, 26)
        Me.txt_CusRKVViewPath.TabIndex = 37
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 64)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(115, 17)
        Me.Label5.TabIndex = 34
        Me.Label5.Text = "dwg Strukturpfad"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 30)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(98, 17)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "RKVView Pfad"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.txtExportfile)
        Me.GroupBox2.Controls.Add(Me.txtStructPath)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.cmdExpFileOpen)
        Me.GroupBox2.Controls.Add(Me.cmdStructPathOpen)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 42)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(631, 81)
        Me.GroupBox2.TabIndex = 43
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "lokale Daten"
        '
        'txtExportfile
        '
        Me.txtExportfile.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtExportfile.Enabled = False
        Me.txtExportfile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.txtExportfile.Location = New System.Drawing.Point(133, 48)
        Me.txtExportfile.Margin = New System.Windows.Forms.Padding(4)
        Me.txtExportfile.Name = "txtExportfile"
        Me.txtExportfile.Size = New System.Drawing.Size(440, 26)
        Me.txtExportfile.TabIndex = 39
        '
        'txtStructPath
        '
        Me.txtStructPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtStructPath.Enabled = False
        Me.txtStructPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.txtStructPath.Location = New System.Drawing.Point(133, 16)
        Me.txtStructPath.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStructPath.Name = "txtStructPath"
        Me.txtStructPath.Size = New System.Drawing.Size(440, 26)
        Me.txtStructPath.TabIndex = 38
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 52)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 17)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "Exportdatei"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 20)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(116, 17)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "dwg-Strukturpfad"
        '
        'cmdExpFileOpen
        '
        Me.cmdExpFileOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExpFileOpen.Enabled = False
        Me.cmdExpFileOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdExpFileOpen.Location = New System.Drawing.Point(583, 48)
        Me.cmdExpFileOpen.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdExpFileOpen.Name = "cmdExpFileOpen"
        Me.cmdExpFileOpen.Size = New System.Drawing.Size(40, 25)
        Me.cmdExpFileOpen.TabIndex = 34
        Me.cmdExpFileOpen.Text = "..."
        Me.cmdExpFileOpen.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdExpFileOpen.UseVisualStyleBackColor = True
        '
        'cmdStructPathOpen
        '
        Me.cmdStructPathOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdStructPathOpen.Enabled = False
        Me.cmdStructPathOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdStructPathOpen.Location = New System.Drawing.Point(583, 16)
        Me.cmdStructPathOpen.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdStructPathOpen.Name = "cmdStructPathOpen"
        Me.cmdStructPathOpen.Size = New System.Drawing.Size(40, 25)
        Me.cmdStructPathOpen.TabIndex = 35
        Me.cmdStructPathOpen.Text = "..."
        Me.cmdStructPathOpen.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.cmdStructPathOpen.UseVisualStyleBackColor = True
        '
        'cmd_DeselectAll
        '
        Me.cmd_DeselectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_DeselectAll.BackgroundImage = CType(resources.GetObject("cmd_DeselectAll.BackgroundImage"), System.Drawing.Image)
        Me.cmd_DeselectAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmd_DeselectAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_DeselectAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.cmd_DeselectAll.Location = New System.Drawing.Point(40, 226)
        Me.cmd_DeselectAll.Margin = New System.Windows.Forms.Padding(1)
        Me.cmd_DeselectAll.Name = "cmd_DeselectAll"
        Me.cmd_DeselectAll.Size = New System.Drawing.Size(29, 27)
        Me.cmd_DeselectAll.TabIndex = 45
        Me.cmd_DeselectAll.UseVisualStyleBackColor = False
        '
        'cmd_SelectAll
        '
        Me.cmd_SelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_SelectAll.BackgroundImage = CType(resources.GetObject("cmd_SelectAll.BackgroundImage"), System.Drawing.Image)
        Me.cmd_SelectAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmd_SelectAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_SelectAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.cmd_SelectAll.Location = New System.Drawing.Point(8, 226)
        Me.cmd_SelectAll.Margin = New System.Windows.Forms.Padding(1)
        Me.cmd_SelectAll.Name = "cmd_SelectAll"
        Me.cmd_SelectAll.Size = New System.Drawing.Size(29, 27)
        Me.cmd_SelectAll.TabIndex = 44
        Me.cmd_SelectAll.UseVisualStyleBackColor = False
        '
        'cmdCloud
        '
        Me.cmdCloud.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCloud.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCloud.Location = New System.Drawing.Point(433, 726)
        Me.cmdCloud.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCloud.Name = "cmdCloud"
        Me.cmdCloud.Size = New System.Drawing.Size(100, 28)
        Me.cmdCloud.TabIndex = 46
        Me.cmdCloud.Text = "CLOUD"
        Me.cmdCloud.UseVisualStyleBackColor = True
        '
        'UC_ExportDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmdCloud)
        Me.Controls.Add(Me.cmd_DeselectAll)
        Me.Controls.Add(Me.cmd_SelectAll)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chk_IncDwg)
        Me.Controls.Add(Me.chk_incRKVFiles)
        Me.Controls.Add(Me.cmdStart)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.picFilter)
        Me.Controls.Add(Me.dgMain)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCfgNew)
        Me.Controls.Add(Me.cmdCfgDelete)
        Me.Controls.Add(Me.cmbConfigs)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "UC_ExportDB"
        Me.Size = New System.Drawing.Size(645, 758)
        CType(Me.picFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chk_IncDwg As CheckBox
    Friend WithEvents chk_incRKVFiles As CheckBox
    Friend WithEvents ttStandard As ToolTip
    Friend WithEvents cmdStart As Button
    Friend WithEvents diaStructPath As FolderBrowserDialog
    Friend WithEvents txtFilter As TextBox
    Friend WithEvents diaExpFile As OpenFileDialog
    Friend WithEvents picFilter As PictureBox
    Friend WithEvents dgMain As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents cmdCfgNew As Button
    Friend WithEvents cmdCfgDelete As Button
    Friend WithEvents cmbConfigs As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txt_CusDWGPath As TextBox
    Friend WithEvents txt_CusRKVViewPath As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents txtExportfile As TextBox
    Friend WithEvents txtStructPath As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents cmdExpFileOpen As Button
    Friend WithEvents cmdStructPathOpen As Button
    Friend WithEvents colExport As DataGridViewCheckBoxColumn
    Friend WithEvents col_DwgFilename As DataGridViewTextBoxColumn
    Friend WithEvents dgDWGName As DataGridViewTextBoxColumn
    Friend WithEvents cmd_DeselectAll As Button
    Friend WithEvents cmd_SelectAll As Button
    Friend WithEvents cmdCloud As Button
End Class
