Partial Class UC_RKVMainUI
  Inherits System.Windows.Forms.UserControl

  'NOTE: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
  'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
  'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_RKVMainUI))
    Me.PAN_RKVMain_Import = New System.Windows.Forms.Panel()
    Me.PAN_RKVImportA = New System.Windows.Forms.Panel()
    Me.Panel5 = New System.Windows.Forms.Panel()
    Me.PG_GewerkImportDetails = New System.Windows.Forms.PropertyGrid()
    Me.Panel4 = New System.Windows.Forms.Panel()
    Me.Splitter1 = New System.Windows.Forms.Splitter()
    Me.TREE_Gewerke = New System.Windows.Forms.TreeView()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.Panel3 = New System.Windows.Forms.Panel()
    Me.Panel2 = New System.Windows.Forms.Panel()
    Me.CHKMinMax_RKVMain_Import = New System.Windows.Forms.CheckBox()
    Me.L_RKVMain_Import = New System.Windows.Forms.Label()
    Me.PAN_RKVImportB = New System.Windows.Forms.Panel()
    Me.sbStart = New System.Windows.Forms.Button()
    Me.CHK_RKVImport_ShowSuccessHatch = New System.Windows.Forms.CheckBox()
    Me.CMD_RKVCheck_START = New System.Windows.Forms.Button()
    Me.Cmd_CfgMultiImport = New System.Windows.Forms.Button()
    Me.CMD_RKVImport_ErrorObjectsShow = New System.Windows.Forms.Button()
    Me.CMD_RKVImport_EraseIdErrorObjects = New System.Windows.Forms.Button()
    Me.CMD_RKVImport_GotoLayout = New System.Windows.Forms.Button()
    Me.CMD_RKVImport_ShowIdError = New System.Windows.Forms.Button()
    Me.TXT_RKVImport_ImportMultiplePath = New System.Windows.Forms.TextBox()
    Me.CMD_RKVImport_ImportMultiplePathSelect = New System.Windows.Forms.Button()
    Me.CHK_RKVImport_ImportMultiple = New System.Windows.Forms.CheckBox()
    Me.CHK_RKVImport_ShowErrors = New System.Windows.Forms.CheckBox()
    Me.CHK_RKVImport_SaveToDB = New System.Windows.Forms.CheckBox()
    Me.CHK_RKVImport_SaveToRkvView = New System.Windows.Forms.CheckBox()
    Me.CHK_RKVImport_ShowErrorsExtended = New System.Windows.Forms.CheckBox()
    Me.cmsPruef = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.cmsiStart = New System.Windows.Forms.ToolStripMenuItem()
    Me.cmsiCloudStart = New System.Windows.Forms.ToolStripMenuItem()
    Me.PAN_Dist01 = New System.Windows.Forms.Panel()
    Me.PAN_DistTop = New System.Windows.Forms.Panel()
    Me.PAN_RKVMain_AddFunctions = New System.Windows.Forms.Panel()
    Me.CMD_RKVMain_AddFunctionsStart = New System.Windows.Forms.Button()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Panel6 = New System.Windows.Forms.Panel()
    Me.COMB_RKVMain_AddFunctions = New System.Windows.Forms.ComboBox()
    Me.CHKMinMax_RKVMain_AddFunctions = New System.Windows.Forms.CheckBox()
    Me.L_RKVMain_AddFunctions = New System.Windows.Forms.Label()
    Me.PAN_Dist02 = New System.Windows.Forms.Panel()
    Me.PAN_RKVMain_Plot = New System.Windows.Forms.Panel()
    Me.CHK_PlotFunctions_RaumFilter = New System.Windows.Forms.CheckBox()
    Me.PAN_PlotFunctions_RaumFilter = New System.Windows.Forms.Panel()
    Me.TXT_PlotFunctions_RaumFilterLast = New System.Windows.Forms.TextBox()
    Me.Label10 = New System.Windows.Forms.Label()
    Me.TXT_PlotFunctions_RaumFilterFirst = New System.Windows.Forms.TextBox()
    Me.Label9 = New System.Windows.Forms.Label()
    Me.LCOMB_PlotFunctions_ZoomTo = New System.Windows.Forms.Panel()
    Me.COMB_PlotFunctions_ZoomTo = New System.Windows.Forms.ComboBox()
    Me.CMD_PlotFunctions_Start = New System.Windows.Forms.Button()
    Me.CHK_PlotFunctions_MarkerCreate = New System.Windows.Forms.CheckBox()
    Me.TXT_PlotFunctions_FileExtension = New System.Windows.Forms.TextBox()
    Me.LCOMB_PlotFunctions_DestType = New System.Windows.Forms.Panel()
    Me.COMB_PlotFunctions_DestType = New System.Windows.Forms.ComboBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.LCOMB_PlotFunctions_ZoomScaleType = New System.Windows.Forms.Panel()
    Me.COMB_PlotFunctions_ZoomScaleType = New System.Windows.Forms.ComboBox()
    Me.TXT_PlotFunctions_ZoomXP = New System.Windows.Forms.TextBox()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.LCOMB_PlotFunctions_Layout = New System.Windows.Forms.Panel()
    Me.COMB_PlotFunctions_Layout = New System.Windows.Forms.ComboBox()
    Me.CHKMinMax_RKVMain_Plot = New System.Windows.Forms.CheckBox()
    Me.L_RKVMain_Plot = New System.Windows.Forms.Label()
    Me.PAN_PlotFunctions_Marker = New System.Windows.Forms.Panel()
    Me.TXT_PlotFunctions_MarkerScale = New System.Windows.Forms.TextBox()
    Me.L_PlotFunctions_MarkerScale = New System.Windows.Forms.Label()
    Me.TXT_PlotFunctions_MarkerLayerName = New System.Windows.Forms.TextBox()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.TXT_PlotFunctions_MarkerBlockName = New System.Windows.Forms.TextBox()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.PAN_RKVMain_Config = New System.Windows.Forms.Panel()
    Me.CMD_HELP = New System.Windows.Forms.Button()
    Me.CMB_RKVConfig_MdbFullFileName = New System.Windows.Forms.ComboBox()
    Me.LCOMB_RKVConfig_Selected = New System.Windows.Forms.Panel()
    Me.COMB_RKVConfig_Selected = New System.Windows.Forms.ComboBox()
    Me.lblConfig = New System.Windows.Forms.Label()
    Me.CMD_RKVConfig_MdbSelect = New System.Windows.Forms.Button()
    Me.lblConfigDB = New System.Windows.Forms.Label()
    Me.CHKMinMax_RKVMain_Config = New System.Windows.Forms.CheckBox()
    Me.L_RKVMain_Config = New System.Windows.Forms.Label()
    Me.PAN_Dist00 = New System.Windows.Forms.Panel()
    Me.TTMain = New System.Windows.Forms.ToolTip(Me.components)
    Me.PAN_RKVMain_Import.SuspendLayout()
    Me.PAN_RKVImportA.SuspendLayout()
    Me.Panel5.SuspendLayout()
    Me.PAN_RKVImportB.SuspendLayout()
    Me.cmsPruef.SuspendLayout()
    Me.PAN_RKVMain_AddFunctions.SuspendLayout()
    Me.Panel6.SuspendLayout()
    Me.PAN_RKVMain_Plot.SuspendLayout()
    Me.PAN_PlotFunctions_RaumFilter.SuspendLayout()
    Me.LCOMB_PlotFunctions_ZoomTo.SuspendLayout()
    Me.LCOMB_PlotFunctions_DestType.SuspendLayout()
    Me.LCOMB_PlotFunctions_ZoomScaleType.SuspendLayout()
    Me.LCOMB_PlotFunctions_Layout.SuspendLayout()
    Me.PAN_PlotFunctions_Marker.SuspendLayout()
    Me.PAN_RKVMain_Config.SuspendLayout()
    Me.LCOMB_RKVConfig_Selected.SuspendLayout()
    Me.SuspendLayout()
    '
    'PAN_RKVMain_Import
    '
    Me.PAN_RKVMain_Import.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PAN_RKVMain_Import.Controls.Add(Me.PAN_RKVImportA)
    Me.PAN_RKVMain_Import.Controls.Add(Me.Panel3)
    Me.PAN_RKVMain_Import.Controls.Add(Me.Panel2)
    Me.PAN_RKVMain_Import.Controls.Add(Me.CHKMinMax_RKVMain_Import)
    Me.PAN_RKVMain_Import.Controls.Add(Me.L_RKVMain_Import)
    Me.PAN_RKVMain_Import.Controls.Add(Me.PAN_RKVImportB)
    Me.PAN_RKVMain_Import.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PAN_RKVMain_Import.Location = New System.Drawing.Point(0, 96)
    Me.PAN_RKVMain_Import.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_RKVMain_Import.Name = "PAN_RKVMain_Import"
    Me.PAN_RKVMain_Import.Size = New System.Drawing.Size(616, 417)
    Me.PAN_RKVMain_Import.TabIndex = 16
    '
    'PAN_RKVImportA
    '
    Me.PAN_RKVImportA.Controls.Add(Me.Panel5)
    Me.PAN_RKVImportA.Controls.Add(Me.Panel4)
    Me.PAN_RKVImportA.Controls.Add(Me.Splitter1)
    Me.PAN_RKVImportA.Controls.Add(Me.TREE_Gewerke)
    Me.PAN_RKVImportA.Controls.Add(Me.Panel1)
    Me.PAN_RKVImportA.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PAN_RKVImportA.Location = New System.Drawing.Point(0, 27)
    Me.PAN_RKVImportA.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_RKVImportA.Name = "PAN_RKVImportA"
    Me.PAN_RKVImportA.Size = New System.Drawing.Size(614, 265)
    Me.PAN_RKVImportA.TabIndex = 24
    '
    'Panel5
    '
    Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Panel5.Controls.Add(Me.PG_GewerkImportDetails)
    Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
    Me.Panel5.Location = New System.Drawing.Point(287, 0)
    Me.Panel5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Panel5.Name = "Panel5"
    Me.Panel5.Size = New System.Drawing.Size(324, 265)
    Me.Panel5.TabIndex = 27
    '
    'PG_GewerkImportDetails
    '
    Me.PG_GewerkImportDetails.BackColor = System.Drawing.SystemColors.Control
    Me.PG_GewerkImportDetails.CategoryForeColor = System.Drawing.SystemColors.InactiveCaptionText
    Me.PG_GewerkImportDetails.CommandsBackColor = System.Drawing.SystemColors.Control
    Me.PG_GewerkImportDetails.Dock = System.Windows.Forms.DockStyle.Fill
    Me.PG_GewerkImportDetails.Enabled = False
    Me.PG_GewerkImportDetails.HelpVisible = False
    Me.PG_GewerkImportDetails.LineColor = System.Drawing.SystemColors.ControlDark
    Me.PG_GewerkImportDetails.Location = New System.Drawing.Point(0, 0)
    Me.PG_GewerkImportDetails.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PG_GewerkImportDetails.Name = "PG_GewerkImportDetails"
    Me.PG_GewerkImportDetails.PropertySort = System.Windows.Forms.PropertySort.NoSort
    Me.PG_GewerkImportDetails.Size = New System.Drawing.Size(322, 263)
    Me.PG_GewerkImportDetails.TabIndex = 23
    Me.PG_GewerkImportDetails.ToolbarVisible = False
    '
    'Panel4
    '
    Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
    Me.Panel4.Location = New System.Drawing.Point(611, 0)
    Me.Panel4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Panel4.Name = "Panel4"
    Me.Panel4.Size = New System.Drawing.Size(3, 265)
    Me.Panel4.TabIndex = 26
    '
    'Splitter1
    '
    Me.Splitter1.Location = New System.Drawing.Point(282, 0)
    Me.Splitter1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Splitter1.Name = "Splitter1"
    Me.Splitter1.Size = New System.Drawing.Size(5, 265)
    Me.Splitter1.TabIndex = 25
    Me.Splitter1.TabStop = False
    '
    'TREE_Gewerke
    '
    Me.TREE_Gewerke.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TREE_Gewerke.CheckBoxes = True
    Me.TREE_Gewerke.Dock = System.Windows.Forms.DockStyle.Left
    Me.TREE_Gewerke.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TREE_Gewerke.FullRowSelect = True
    Me.TREE_Gewerke.Location = New System.Drawing.Point(3, 0)
    Me.TREE_Gewerke.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TREE_Gewerke.Name = "TREE_Gewerke"
    Me.TREE_Gewerke.Size = New System.Drawing.Size(279, 265)
    Me.TREE_Gewerke.TabIndex = 22
    '
    'Panel1
    '
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
    Me.Panel1.Location = New System.Drawing.Point(0, 0)
    Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(3, 265)
    Me.Panel1.TabIndex = 24
    '
    'Panel3
    '
    Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
    Me.Panel3.Location = New System.Drawing.Point(0, 22)
    Me.Panel3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Panel3.Name = "Panel3"
    Me.Panel3.Size = New System.Drawing.Size(614, 5)
    Me.Panel3.TabIndex = 26
    '
    'Panel2
    '
    Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel2.Location = New System.Drawing.Point(0, 292)
    Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.Panel2.Name = "Panel2"
    Me.Panel2.Size = New System.Drawing.Size(614, 2)
    Me.Panel2.TabIndex = 25
    '
    'CHKMinMax_RKVMain_Import
    '
    Me.CHKMinMax_RKVMain_Import.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CHKMinMax_RKVMain_Import.Appearance = System.Windows.Forms.Appearance.Button
    Me.CHKMinMax_RKVMain_Import.BackColor = System.Drawing.Color.Red
    Me.CHKMinMax_RKVMain_Import.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.CHKMinMax_RKVMain_Import.FlatAppearance.BorderSize = 0
    Me.CHKMinMax_RKVMain_Import.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_Import.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CHKMinMax_RKVMain_Import.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHKMinMax_RKVMain_Import.Image = CType(resources.GetObject("CHKMinMax_RKVMain_Import.Image"), System.Drawing.Image)
    Me.CHKMinMax_RKVMain_Import.Location = New System.Drawing.Point(582, -1)
    Me.CHKMinMax_RKVMain_Import.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHKMinMax_RKVMain_Import.Name = "CHKMinMax_RKVMain_Import"
    Me.CHKMinMax_RKVMain_Import.Size = New System.Drawing.Size(37, 23)
    Me.CHKMinMax_RKVMain_Import.TabIndex = 14
    Me.CHKMinMax_RKVMain_Import.UseVisualStyleBackColor = False
    Me.CHKMinMax_RKVMain_Import.Visible = False
    '
    'L_RKVMain_Import
    '
    Me.L_RKVMain_Import.BackColor = System.Drawing.SystemColors.ControlDark
    Me.L_RKVMain_Import.Dock = System.Windows.Forms.DockStyle.Top
    Me.L_RKVMain_Import.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.L_RKVMain_Import.ForeColor = System.Drawing.SystemColors.InactiveBorder
    Me.L_RKVMain_Import.Location = New System.Drawing.Point(0, 0)
    Me.L_RKVMain_Import.Margin = New System.Windows.Forms.Padding(0)
    Me.L_RKVMain_Import.Name = "L_RKVMain_Import"
    Me.L_RKVMain_Import.Size = New System.Drawing.Size(614, 22)
    Me.L_RKVMain_Import.TabIndex = 1
    Me.L_RKVMain_Import.Text = "Analyse/Import ==> FM-Datenbank"
    '
    'PAN_RKVImportB
    '
    Me.PAN_RKVImportB.Controls.Add(Me.sbStart)
    Me.PAN_RKVImportB.Controls.Add(Me.CHK_RKVImport_ShowSuccessHatch)
    Me.PAN_RKVImportB.Controls.Add(Me.CMD_RKVCheck_START)
    Me.PAN_RKVImportB.Controls.Add(Me.Cmd_CfgMultiImport)
    Me.PAN_RKVImportB.Controls.Add(Me.CMD_RKVImport_ErrorObjectsShow)
    Me.PAN_RKVImportB.Controls.Add(Me.CMD_RKVImport_EraseIdErrorObjects)
    Me.PAN_RKVImportB.Controls.Add(Me.CMD_RKVImport_GotoLayout)
    Me.PAN_RKVImportB.Controls.Add(Me.CMD_RKVImport_ShowIdError)
    Me.PAN_RKVImportB.Controls.Add(Me.TXT_RKVImport_ImportMultiplePath)
    Me.PAN_RKVImportB.Controls.Add(Me.CMD_RKVImport_ImportMultiplePathSelect)
    Me.PAN_RKVImportB.Controls.Add(Me.CHK_RKVImport_ImportMultiple)
    Me.PAN_RKVImportB.Controls.Add(Me.CHK_RKVImport_ShowErrors)
    Me.PAN_RKVImportB.Controls.Add(Me.CHK_RKVImport_SaveToDB)
    Me.PAN_RKVImportB.Controls.Add(Me.CHK_RKVImport_SaveToRkvView)
    Me.PAN_RKVImportB.Controls.Add(Me.CHK_RKVImport_ShowErrorsExtended)
    Me.PAN_RKVImportB.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PAN_RKVImportB.Location = New System.Drawing.Point(0, 294)
    Me.PAN_RKVImportB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_RKVImportB.Name = "PAN_RKVImportB"
    Me.PAN_RKVImportB.Size = New System.Drawing.Size(614, 121)
    Me.PAN_RKVImportB.TabIndex = 21
    '
    'sbStart
    '
    Me.sbStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.sbStart.BackColor = System.Drawing.SystemColors.Control
    Me.sbStart.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.sbStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.sbStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.sbStart.Location = New System.Drawing.Point(461, 90)
    Me.sbStart.Margin = New System.Windows.Forms.Padding(1)
    Me.sbStart.Name = "sbStart"
    Me.sbStart.Size = New System.Drawing.Size(149, 27)
    Me.sbStart.TabIndex = 33
    Me.sbStart.Text = "S T A R T"
    Me.TTMain.SetToolTip(Me.sbStart, "Analyse/Import starten")
    Me.sbStart.UseVisualStyleBackColor = False
    '
    'CHK_RKVImport_ShowSuccessHatch
    '
    Me.CHK_RKVImport_ShowSuccessHatch.Checked = True
    Me.CHK_RKVImport_ShowSuccessHatch.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CHK_RKVImport_ShowSuccessHatch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_RKVImport_ShowSuccessHatch.Location = New System.Drawing.Point(308, 60)
    Me.CHK_RKVImport_ShowSuccessHatch.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_RKVImport_ShowSuccessHatch.Name = "CHK_RKVImport_ShowSuccessHatch"
    Me.CHK_RKVImport_ShowSuccessHatch.Size = New System.Drawing.Size(161, 21)
    Me.CHK_RKVImport_ShowSuccessHatch.TabIndex = 32
    Me.CHK_RKVImport_ShowSuccessHatch.Text = "Ergebnis markieren"
    Me.TTMain.SetToolTip(Me.CHK_RKVImport_ShowSuccessHatch, "wenn aktiviert, werden in erkannte Flächen Schraffuren generiert")
    Me.CHK_RKVImport_ShowSuccessHatch.UseVisualStyleBackColor = True
    '
    'CMD_RKVCheck_START
    '
    Me.CMD_RKVCheck_START.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVCheck_START.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVCheck_START.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVCheck_START.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVCheck_START.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVCheck_START.Location = New System.Drawing.Point(310, 90)
    Me.CMD_RKVCheck_START.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVCheck_START.Name = "CMD_RKVCheck_START"
    Me.CMD_RKVCheck_START.Size = New System.Drawing.Size(149, 27)
    Me.CMD_RKVCheck_START.TabIndex = 31
    Me.CMD_RKVCheck_START.Text = "Pruefen"
    Me.TTMain.SetToolTip(Me.CMD_RKVCheck_START, "Analyse/Import starten")
    Me.CMD_RKVCheck_START.UseVisualStyleBackColor = False
    '
    'Cmd_CfgMultiImport
    '
    Me.Cmd_CfgMultiImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Cmd_CfgMultiImport.BackColor = System.Drawing.SystemColors.Control
    Me.Cmd_CfgMultiImport.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.Cmd_CfgMultiImport.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.Cmd_CfgMultiImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.Cmd_CfgMultiImport.Image = CType(resources.GetObject("Cmd_CfgMultiImport.Image"), System.Drawing.Image)
    Me.Cmd_CfgMultiImport.Location = New System.Drawing.Point(582, 4)
    Me.Cmd_CfgMultiImport.Margin = New System.Windows.Forms.Padding(1)
    Me.Cmd_CfgMultiImport.Name = "Cmd_CfgMultiImport"
    Me.Cmd_CfgMultiImport.Size = New System.Drawing.Size(32, 26)
    Me.Cmd_CfgMultiImport.TabIndex = 30
    Me.TTMain.SetToolTip(Me.Cmd_CfgMultiImport, "Mehrfachimport konfigurieren")
    Me.Cmd_CfgMultiImport.UseVisualStyleBackColor = False
    '
    'CMD_RKVImport_ErrorObjectsShow
    '
    Me.CMD_RKVImport_ErrorObjectsShow.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVImport_ErrorObjectsShow.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVImport_ErrorObjectsShow.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVImport_ErrorObjectsShow.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVImport_ErrorObjectsShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVImport_ErrorObjectsShow.Image = CType(resources.GetObject("CMD_RKVImport_ErrorObjectsShow.Image"), System.Drawing.Image)
    Me.CMD_RKVImport_ErrorObjectsShow.Location = New System.Drawing.Point(582, 32)
    Me.CMD_RKVImport_ErrorObjectsShow.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVImport_ErrorObjectsShow.Name = "CMD_RKVImport_ErrorObjectsShow"
    Me.CMD_RKVImport_ErrorObjectsShow.Size = New System.Drawing.Size(32, 27)
    Me.CMD_RKVImport_ErrorObjectsShow.TabIndex = 28
    Me.TTMain.SetToolTip(Me.CMD_RKVImport_ErrorObjectsShow, "Detailanzeige der Fehler der letzten Übernahme.")
    Me.CMD_RKVImport_ErrorObjectsShow.UseVisualStyleBackColor = False
    '
    'CMD_RKVImport_EraseIdErrorObjects
    '
    Me.CMD_RKVImport_EraseIdErrorObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVImport_EraseIdErrorObjects.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVImport_EraseIdErrorObjects.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVImport_EraseIdErrorObjects.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVImport_EraseIdErrorObjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVImport_EraseIdErrorObjects.Image = CType(resources.GetObject("CMD_RKVImport_EraseIdErrorObjects.Image"), System.Drawing.Image)
    Me.CMD_RKVImport_EraseIdErrorObjects.Location = New System.Drawing.Point(550, 32)
    Me.CMD_RKVImport_EraseIdErrorObjects.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVImport_EraseIdErrorObjects.Name = "CMD_RKVImport_EraseIdErrorObjects"
    Me.CMD_RKVImport_EraseIdErrorObjects.Size = New System.Drawing.Size(32, 27)
    Me.CMD_RKVImport_EraseIdErrorObjects.TabIndex = 25
    Me.TTMain.SetToolTip(Me.CMD_RKVImport_EraseIdErrorObjects, "angezeigte Flächenfehler-Elemente aus der aktuellen Zeichnung löschen")
    Me.CMD_RKVImport_EraseIdErrorObjects.UseVisualStyleBackColor = False
    '
    'CMD_RKVImport_GotoLayout
    '
    Me.CMD_RKVImport_GotoLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVImport_GotoLayout.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVImport_GotoLayout.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVImport_GotoLayout.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVImport_GotoLayout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVImport_GotoLayout.Location = New System.Drawing.Point(478, 32)
    Me.CMD_RKVImport_GotoLayout.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVImport_GotoLayout.Name = "CMD_RKVImport_GotoLayout"
    Me.CMD_RKVImport_GotoLayout.Size = New System.Drawing.Size(32, 27)
    Me.CMD_RKVImport_GotoLayout.TabIndex = 24
    Me.CMD_RKVImport_GotoLayout.Text = "L"
    Me.TTMain.SetToolTip(Me.CMD_RKVImport_GotoLayout, "Springt zum Übernahmelayout")
    Me.CMD_RKVImport_GotoLayout.UseVisualStyleBackColor = False
    '
    'CMD_RKVImport_ShowIdError
    '
    Me.CMD_RKVImport_ShowIdError.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVImport_ShowIdError.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVImport_ShowIdError.Enabled = False
    Me.CMD_RKVImport_ShowIdError.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVImport_ShowIdError.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVImport_ShowIdError.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVImport_ShowIdError.Image = CType(resources.GetObject("CMD_RKVImport_ShowIdError.Image"), System.Drawing.Image)
    Me.CMD_RKVImport_ShowIdError.Location = New System.Drawing.Point(517, 32)
    Me.CMD_RKVImport_ShowIdError.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVImport_ShowIdError.Name = "CMD_RKVImport_ShowIdError"
    Me.CMD_RKVImport_ShowIdError.Size = New System.Drawing.Size(32, 27)
    Me.CMD_RKVImport_ShowIdError.TabIndex = 24
    Me.TTMain.SetToolTip(Me.CMD_RKVImport_ShowIdError, "Flächenfehler in aktueller Zeichnung neu generieren lassen")
    Me.CMD_RKVImport_ShowIdError.UseVisualStyleBackColor = False
    '
    'TXT_RKVImport_ImportMultiplePath
    '
    Me.TXT_RKVImport_ImportMultiplePath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_RKVImport_ImportMultiplePath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_RKVImport_ImportMultiplePath.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_RKVImport_ImportMultiplePath.Location = New System.Drawing.Point(108, 4)
    Me.TXT_RKVImport_ImportMultiplePath.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_RKVImport_ImportMultiplePath.Name = "TXT_RKVImport_ImportMultiplePath"
    Me.TXT_RKVImport_ImportMultiplePath.Size = New System.Drawing.Size(440, 22)
    Me.TXT_RKVImport_ImportMultiplePath.TabIndex = 22
    Me.TTMain.SetToolTip(Me.TXT_RKVImport_ImportMultiplePath, "Verzeichnis, aus welchem alle Zeichnungen übernommen werden sollen")
    '
    'CMD_RKVImport_ImportMultiplePathSelect
    '
    Me.CMD_RKVImport_ImportMultiplePathSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVImport_ImportMultiplePathSelect.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVImport_ImportMultiplePathSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVImport_ImportMultiplePathSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVImport_ImportMultiplePathSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVImport_ImportMultiplePathSelect.Image = CType(resources.GetObject("CMD_RKVImport_ImportMultiplePathSelect.Image"), System.Drawing.Image)
    Me.CMD_RKVImport_ImportMultiplePathSelect.Location = New System.Drawing.Point(549, 4)
    Me.CMD_RKVImport_ImportMultiplePathSelect.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVImport_ImportMultiplePathSelect.Name = "CMD_RKVImport_ImportMultiplePathSelect"
    Me.CMD_RKVImport_ImportMultiplePathSelect.Size = New System.Drawing.Size(32, 26)
    Me.CMD_RKVImport_ImportMultiplePathSelect.TabIndex = 21
    Me.TTMain.SetToolTip(Me.CMD_RKVImport_ImportMultiplePathSelect, "Verzeichnis von auswählen, aus welchem alle Zeichnungen übernommen werden sollen")
    Me.CMD_RKVImport_ImportMultiplePathSelect.UseVisualStyleBackColor = False
    '
    'CHK_RKVImport_ImportMultiple
    '
    Me.CHK_RKVImport_ImportMultiple.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_RKVImport_ImportMultiple.Location = New System.Drawing.Point(4, 4)
    Me.CHK_RKVImport_ImportMultiple.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_RKVImport_ImportMultiple.Name = "CHK_RKVImport_ImportMultiple"
    Me.CHK_RKVImport_ImportMultiple.Size = New System.Drawing.Size(299, 25)
    Me.CHK_RKVImport_ImportMultiple.TabIndex = 18
    Me.CHK_RKVImport_ImportMultiple.Text = "Multi-Import"
    Me.TTMain.SetToolTip(Me.CHK_RKVImport_ImportMultiple, "wenn aktiviert, dann werden alle Zeichnungen aus dem nebenstehenden" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Verzeichnis übernommen, wenn" &
        " nicht aktiviert, dann wird die aktuelle Dwg" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "analysiert/importiert.")
    Me.CHK_RKVImport_ImportMultiple.UseVisualStyleBackColor = True
    '
    'CHK_RKVImport_ShowErrors
    '
    Me.CHK_RKVImport_ShowErrors.Checked = True
    Me.CHK_RKVImport_ShowErrors.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CHK_RKVImport_ShowErrors.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_RKVImport_ShowErrors.Location = New System.Drawing.Point(4, 36)
    Me.CHK_RKVImport_ShowErrors.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_RKVImport_ShowErrors.Name = "CHK_RKVImport_ShowErrors"
    Me.CHK_RKVImport_ShowErrors.Size = New System.Drawing.Size(279, 21)
    Me.CHK_RKVImport_ShowErrors.TabIndex = 17
    Me.CHK_RKVImport_ShowErrors.Text = "Fehler anzeigen (Flächen und Labels)"
    Me.CHK_RKVImport_ShowErrors.UseVisualStyleBackColor = True
    '
    'CHK_RKVImport_SaveToDB
    '
    Me.CHK_RKVImport_SaveToDB.Checked = True
    Me.CHK_RKVImport_SaveToDB.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CHK_RKVImport_SaveToDB.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_RKVImport_SaveToDB.Location = New System.Drawing.Point(4, 78)
    Me.CHK_RKVImport_SaveToDB.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_RKVImport_SaveToDB.Name = "CHK_RKVImport_SaveToDB"
    Me.CHK_RKVImport_SaveToDB.Size = New System.Drawing.Size(105, 21)
    Me.CHK_RKVImport_SaveToDB.TabIndex = 26
    Me.CHK_RKVImport_SaveToDB.Text = "DB-Export"
    Me.TTMain.SetToolTip(Me.CHK_RKVImport_SaveToDB, "wenn aktiviert, werden die Daten in die Datenbank übernommen," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "wenn nicht aktiviert, wird de" &
        "r Importvorgang nur simuliert um Fehler anzuzeigen, es wird die Datenbank" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dabei nicht geschrieben.")
    Me.CHK_RKVImport_SaveToDB.UseVisualStyleBackColor = True
    '
    'CHK_RKVImport_SaveToRkvView
    '
    Me.CHK_RKVImport_SaveToRkvView.Checked = True
    Me.CHK_RKVImport_SaveToRkvView.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CHK_RKVImport_SaveToRkvView.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_RKVImport_SaveToRkvView.Location = New System.Drawing.Point(4, 98)
    Me.CHK_RKVImport_SaveToRkvView.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_RKVImport_SaveToRkvView.Name = "CHK_RKVImport_SaveToRkvView"
    Me.CHK_RKVImport_SaveToRkvView.Size = New System.Drawing.Size(143, 21)
    Me.CHK_RKVImport_SaveToRkvView.TabIndex = 27
    Me.CHK_RKVImport_SaveToRkvView.Text = "RKVView-Export"
    Me.TTMain.SetToolTip(Me.CHK_RKVImport_SaveToRkvView, "wenn aktiviert, werden die Daten für RKVView aufbereitet und exportiert," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "es werden die Ge" &
        "werke, die lt. Konfiguration für DWF-/XML-Export" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "eingerichtet sind, exportiert." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
    Me.CHK_RKVImport_SaveToRkvView.UseVisualStyleBackColor = True
    '
    'CHK_RKVImport_ShowErrorsExtended
    '
    Me.CHK_RKVImport_ShowErrorsExtended.Checked = True
    Me.CHK_RKVImport_ShowErrorsExtended.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CHK_RKVImport_ShowErrorsExtended.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_RKVImport_ShowErrorsExtended.Location = New System.Drawing.Point(4, 57)
    Me.CHK_RKVImport_ShowErrorsExtended.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_RKVImport_ShowErrorsExtended.Name = "CHK_RKVImport_ShowErrorsExtended"
    Me.CHK_RKVImport_ShowErrorsExtended.Size = New System.Drawing.Size(284, 21)
    Me.CHK_RKVImport_ShowErrorsExtended.TabIndex = 29
    Me.CHK_RKVImport_ShowErrorsExtended.Text = "erweitere Fehlerprüfung (Attributswerte)"
    Me.TTMain.SetToolTip(Me.CHK_RKVImport_ShowErrorsExtended, "wenn aktiviert, werden die Daten in die Datenbank übernommen," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "wenn nicht aktiviert, wird de" &
        "r Importvorgang nur simuliert um Fehler anzuzeigen, es wird die Datenbank" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "dabei nicht geschrieben.")
    Me.CHK_RKVImport_ShowErrorsExtended.UseVisualStyleBackColor = True
    '
    'cmsPruef
    '
    Me.cmsPruef.ImageScalingSize = New System.Drawing.Size(20, 20)
    Me.cmsPruef.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsiStart, Me.cmsiCloudStart})
    Me.cmsPruef.Name = "cmsPruef"
    Me.cmsPruef.Size = New System.Drawing.Size(163, 52)
    '
    'cmsiStart
    '
    Me.cmsiStart.Name = "cmsiStart"
    Me.cmsiStart.Size = New System.Drawing.Size(162, 24)
    Me.cmsiStart.Text = "Start"
    '
    'cmsiCloudStart
    '
    Me.cmsiCloudStart.Name = "cmsiCloudStart"
    Me.cmsiCloudStart.Size = New System.Drawing.Size(162, 24)
    Me.cmsiCloudStart.Text = "Start (Cloud)"
    '
    'PAN_Dist01
    '
    Me.PAN_Dist01.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PAN_Dist01.Location = New System.Drawing.Point(0, 513)
    Me.PAN_Dist01.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_Dist01.Name = "PAN_Dist01"
    Me.PAN_Dist01.Size = New System.Drawing.Size(616, 5)
    Me.PAN_Dist01.TabIndex = 17
    '
    'PAN_DistTop
    '
    Me.PAN_DistTop.Dock = System.Windows.Forms.DockStyle.Top
    Me.PAN_DistTop.Location = New System.Drawing.Point(0, 0)
    Me.PAN_DistTop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_DistTop.Name = "PAN_DistTop"
    Me.PAN_DistTop.Size = New System.Drawing.Size(616, 7)
    Me.PAN_DistTop.TabIndex = 18
    '
    'PAN_RKVMain_AddFunctions
    '
    Me.PAN_RKVMain_AddFunctions.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PAN_RKVMain_AddFunctions.Controls.Add(Me.CMD_RKVMain_AddFunctionsStart)
    Me.PAN_RKVMain_AddFunctions.Controls.Add(Me.Label3)
    Me.PAN_RKVMain_AddFunctions.Controls.Add(Me.Panel6)
    Me.PAN_RKVMain_AddFunctions.Controls.Add(Me.CHKMinMax_RKVMain_AddFunctions)
    Me.PAN_RKVMain_AddFunctions.Controls.Add(Me.L_RKVMain_AddFunctions)
    Me.PAN_RKVMain_AddFunctions.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PAN_RKVMain_AddFunctions.Location = New System.Drawing.Point(0, 814)
    Me.PAN_RKVMain_AddFunctions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_RKVMain_AddFunctions.Name = "PAN_RKVMain_AddFunctions"
    Me.PAN_RKVMain_AddFunctions.Size = New System.Drawing.Size(616, 88)
    Me.PAN_RKVMain_AddFunctions.TabIndex = 19
    '
    'CMD_RKVMain_AddFunctionsStart
    '
    Me.CMD_RKVMain_AddFunctionsStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVMain_AddFunctionsStart.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVMain_AddFunctionsStart.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVMain_AddFunctionsStart.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVMain_AddFunctionsStart.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVMain_AddFunctionsStart.Location = New System.Drawing.Point(277, 54)
    Me.CMD_RKVMain_AddFunctionsStart.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVMain_AddFunctionsStart.Name = "CMD_RKVMain_AddFunctionsStart"
    Me.CMD_RKVMain_AddFunctionsStart.Size = New System.Drawing.Size(339, 27)
    Me.CMD_RKVMain_AddFunctionsStart.TabIndex = 25
    Me.CMD_RKVMain_AddFunctionsStart.Text = "S T A R T"
    Me.TTMain.SetToolTip(Me.CMD_RKVMain_AddFunctionsStart, "Analyse/Import starten")
    Me.CMD_RKVMain_AddFunctionsStart.UseVisualStyleBackColor = False
    '
    'Label3
    '
    Me.Label3.Location = New System.Drawing.Point(0, 26)
    Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(100, 25)
    Me.Label3.TabIndex = 24
    Me.Label3.Text = "Funktion:"
    Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Panel6
    '
    Me.Panel6.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.Panel6.Controls.Add(Me.COMB_RKVMain_AddFunctions)
    Me.Panel6.Location = New System.Drawing.Point(108, 26)
    Me.Panel6.Margin = New System.Windows.Forms.Padding(1, 4, 4, 4)
    Me.Panel6.Name = "Panel6"
    Me.Panel6.Size = New System.Drawing.Size(504, 24)
    Me.Panel6.TabIndex = 23
    '
    'COMB_RKVMain_AddFunctions
    '
    Me.COMB_RKVMain_AddFunctions.Dock = System.Windows.Forms.DockStyle.Fill
    Me.COMB_RKVMain_AddFunctions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.COMB_RKVMain_AddFunctions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.COMB_RKVMain_AddFunctions.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.COMB_RKVMain_AddFunctions.IntegralHeight = False
    Me.COMB_RKVMain_AddFunctions.ItemHeight = 16
    Me.COMB_RKVMain_AddFunctions.Location = New System.Drawing.Point(0, 0)
    Me.COMB_RKVMain_AddFunctions.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
    Me.COMB_RKVMain_AddFunctions.Name = "COMB_RKVMain_AddFunctions"
    Me.COMB_RKVMain_AddFunctions.Size = New System.Drawing.Size(502, 24)
    Me.COMB_RKVMain_AddFunctions.Sorted = True
    Me.COMB_RKVMain_AddFunctions.TabIndex = 0
    Me.TTMain.SetToolTip(Me.COMB_RKVMain_AddFunctions, "Zusatzfunktionen wählen/ausführen")
    '
    'CHKMinMax_RKVMain_AddFunctions
    '
    Me.CHKMinMax_RKVMain_AddFunctions.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CHKMinMax_RKVMain_AddFunctions.Appearance = System.Windows.Forms.Appearance.Button
    Me.CHKMinMax_RKVMain_AddFunctions.BackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_AddFunctions.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.CHKMinMax_RKVMain_AddFunctions.FlatAppearance.BorderSize = 0
    Me.CHKMinMax_RKVMain_AddFunctions.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_AddFunctions.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CHKMinMax_RKVMain_AddFunctions.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHKMinMax_RKVMain_AddFunctions.Image = CType(resources.GetObject("CHKMinMax_RKVMain_AddFunctions.Image"), System.Drawing.Image)
    Me.CHKMinMax_RKVMain_AddFunctions.Location = New System.Drawing.Point(582, -1)
    Me.CHKMinMax_RKVMain_AddFunctions.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHKMinMax_RKVMain_AddFunctions.Name = "CHKMinMax_RKVMain_AddFunctions"
    Me.CHKMinMax_RKVMain_AddFunctions.Size = New System.Drawing.Size(37, 23)
    Me.CHKMinMax_RKVMain_AddFunctions.TabIndex = 14
    Me.CHKMinMax_RKVMain_AddFunctions.UseVisualStyleBackColor = False
    '
    'L_RKVMain_AddFunctions
    '
    Me.L_RKVMain_AddFunctions.BackColor = System.Drawing.SystemColors.ControlDark
    Me.L_RKVMain_AddFunctions.Dock = System.Windows.Forms.DockStyle.Top
    Me.L_RKVMain_AddFunctions.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.L_RKVMain_AddFunctions.ForeColor = System.Drawing.SystemColors.InactiveBorder
    Me.L_RKVMain_AddFunctions.Location = New System.Drawing.Point(0, 0)
    Me.L_RKVMain_AddFunctions.Margin = New System.Windows.Forms.Padding(0)
    Me.L_RKVMain_AddFunctions.Name = "L_RKVMain_AddFunctions"
    Me.L_RKVMain_AddFunctions.Size = New System.Drawing.Size(614, 22)
    Me.L_RKVMain_AddFunctions.TabIndex = 1
    Me.L_RKVMain_AddFunctions.Text = "Zusatzfunktionen/-module"
    '
    'PAN_Dist02
    '
    Me.PAN_Dist02.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PAN_Dist02.Location = New System.Drawing.Point(0, 809)
    Me.PAN_Dist02.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_Dist02.Name = "PAN_Dist02"
    Me.PAN_Dist02.Size = New System.Drawing.Size(616, 5)
    Me.PAN_Dist02.TabIndex = 20
    '
    'PAN_RKVMain_Plot
    '
    Me.PAN_RKVMain_Plot.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PAN_RKVMain_Plot.Controls.Add(Me.CHK_PlotFunctions_RaumFilter)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.PAN_PlotFunctions_RaumFilter)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.LCOMB_PlotFunctions_ZoomTo)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.CMD_PlotFunctions_Start)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.CHK_PlotFunctions_MarkerCreate)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.TXT_PlotFunctions_FileExtension)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.LCOMB_PlotFunctions_DestType)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.Label6)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.LCOMB_PlotFunctions_ZoomScaleType)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.TXT_PlotFunctions_ZoomXP)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.Label5)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.Label4)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.LCOMB_PlotFunctions_Layout)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.CHKMinMax_RKVMain_Plot)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.L_RKVMain_Plot)
    Me.PAN_RKVMain_Plot.Controls.Add(Me.PAN_PlotFunctions_Marker)
    Me.PAN_RKVMain_Plot.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.PAN_RKVMain_Plot.Location = New System.Drawing.Point(0, 518)
    Me.PAN_RKVMain_Plot.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_RKVMain_Plot.Name = "PAN_RKVMain_Plot"
    Me.PAN_RKVMain_Plot.Size = New System.Drawing.Size(616, 291)
    Me.PAN_RKVMain_Plot.TabIndex = 21
    '
    'CHK_PlotFunctions_RaumFilter
    '
    Me.CHK_PlotFunctions_RaumFilter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_PlotFunctions_RaumFilter.Location = New System.Drawing.Point(13, 174)
    Me.CHK_PlotFunctions_RaumFilter.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_PlotFunctions_RaumFilter.Name = "CHK_PlotFunctions_RaumFilter"
    Me.CHK_PlotFunctions_RaumFilter.Size = New System.Drawing.Size(104, 25)
    Me.CHK_PlotFunctions_RaumFilter.TabIndex = 39
    Me.CHK_PlotFunctions_RaumFilter.Text = "Raumfilter"
    Me.TTMain.SetToolTip(Me.CHK_PlotFunctions_RaumFilter, "wenn aktiviert, dann werden nur die Räume ausgegeben," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "deren RaumID's unten angeführt sind.")
    Me.CHK_PlotFunctions_RaumFilter.UseVisualStyleBackColor = True
    '
    'PAN_PlotFunctions_RaumFilter
    '
    Me.PAN_PlotFunctions_RaumFilter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PAN_PlotFunctions_RaumFilter.Controls.Add(Me.TXT_PlotFunctions_RaumFilterLast)
    Me.PAN_PlotFunctions_RaumFilter.Controls.Add(Me.Label10)
    Me.PAN_PlotFunctions_RaumFilter.Controls.Add(Me.TXT_PlotFunctions_RaumFilterFirst)
    Me.PAN_PlotFunctions_RaumFilter.Controls.Add(Me.Label9)
    Me.PAN_PlotFunctions_RaumFilter.Location = New System.Drawing.Point(3, 185)
    Me.PAN_PlotFunctions_RaumFilter.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_PlotFunctions_RaumFilter.Name = "PAN_PlotFunctions_RaumFilter"
    Me.PAN_PlotFunctions_RaumFilter.Size = New System.Drawing.Size(606, 70)
    Me.PAN_PlotFunctions_RaumFilter.TabIndex = 38
    '
    'TXT_PlotFunctions_RaumFilterLast
    '
    Me.TXT_PlotFunctions_RaumFilterLast.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_PlotFunctions_RaumFilterLast.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_RaumFilterLast.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_RaumFilterLast.Location = New System.Drawing.Point(104, 42)
    Me.TXT_PlotFunctions_RaumFilterLast.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_RaumFilterLast.Name = "TXT_PlotFunctions_RaumFilterLast"
    Me.TXT_PlotFunctions_RaumFilterLast.Size = New System.Drawing.Size(498, 22)
    Me.TXT_PlotFunctions_RaumFilterLast.TabIndex = 41
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_RaumFilterLast, "RaumID des letzten auszugebenden Raums")
    '
    'Label10
    '
    Me.Label10.Location = New System.Drawing.Point(5, 42)
    Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label10.Name = "Label10"
    Me.Label10.Size = New System.Drawing.Size(100, 25)
    Me.Label10.TabIndex = 40
    Me.Label10.Text = "bis Raum:"
    Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'TXT_PlotFunctions_RaumFilterFirst
    '
    Me.TXT_PlotFunctions_RaumFilterFirst.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_PlotFunctions_RaumFilterFirst.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_RaumFilterFirst.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_RaumFilterFirst.Location = New System.Drawing.Point(104, 16)
    Me.TXT_PlotFunctions_RaumFilterFirst.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_RaumFilterFirst.Name = "TXT_PlotFunctions_RaumFilterFirst"
    Me.TXT_PlotFunctions_RaumFilterFirst.Size = New System.Drawing.Size(498, 22)
    Me.TXT_PlotFunctions_RaumFilterFirst.TabIndex = 39
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_RaumFilterFirst, "RaumID des ersten auszugebenden Raums")
    '
    'Label9
    '
    Me.Label9.Location = New System.Drawing.Point(5, 16)
    Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label9.Name = "Label9"
    Me.Label9.Size = New System.Drawing.Size(100, 25)
    Me.Label9.TabIndex = 38
    Me.Label9.Text = "von Raum:"
    Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'LCOMB_PlotFunctions_ZoomTo
    '
    Me.LCOMB_PlotFunctions_ZoomTo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.LCOMB_PlotFunctions_ZoomTo.Controls.Add(Me.COMB_PlotFunctions_ZoomTo)
    Me.LCOMB_PlotFunctions_ZoomTo.Location = New System.Drawing.Point(108, 53)
    Me.LCOMB_PlotFunctions_ZoomTo.Margin = New System.Windows.Forms.Padding(1, 4, 4, 4)
    Me.LCOMB_PlotFunctions_ZoomTo.Name = "LCOMB_PlotFunctions_ZoomTo"
    Me.LCOMB_PlotFunctions_ZoomTo.Size = New System.Drawing.Size(106, 24)
    Me.LCOMB_PlotFunctions_ZoomTo.TabIndex = 37
    '
    'COMB_PlotFunctions_ZoomTo
    '
    Me.COMB_PlotFunctions_ZoomTo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.COMB_PlotFunctions_ZoomTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.COMB_PlotFunctions_ZoomTo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.COMB_PlotFunctions_ZoomTo.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.COMB_PlotFunctions_ZoomTo.IntegralHeight = False
    Me.COMB_PlotFunctions_ZoomTo.ItemHeight = 16
    Me.COMB_PlotFunctions_ZoomTo.Items.AddRange(New Object() {"zu Raum", "zu Gesamt (Extents)", "kein Zoom"})
    Me.COMB_PlotFunctions_ZoomTo.Location = New System.Drawing.Point(0, 0)
    Me.COMB_PlotFunctions_ZoomTo.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
    Me.COMB_PlotFunctions_ZoomTo.Name = "COMB_PlotFunctions_ZoomTo"
    Me.COMB_PlotFunctions_ZoomTo.Size = New System.Drawing.Size(103, 24)
    Me.COMB_PlotFunctions_ZoomTo.TabIndex = 0
    Me.TTMain.SetToolTip(Me.COMB_PlotFunctions_ZoomTo, "Zoom zu Extents oder zu Raum")
    '
    'CMD_PlotFunctions_Start
    '
    Me.CMD_PlotFunctions_Start.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_PlotFunctions_Start.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_PlotFunctions_Start.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_PlotFunctions_Start.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_PlotFunctions_Start.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_PlotFunctions_Start.Location = New System.Drawing.Point(277, 258)
    Me.CMD_PlotFunctions_Start.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_PlotFunctions_Start.Name = "CMD_PlotFunctions_Start"
    Me.CMD_PlotFunctions_Start.Size = New System.Drawing.Size(339, 27)
    Me.CMD_PlotFunctions_Start.TabIndex = 36
    Me.CMD_PlotFunctions_Start.Text = "S T A R T"
    Me.TTMain.SetToolTip(Me.CMD_PlotFunctions_Start, "Analyse/Import starten")
    Me.CMD_PlotFunctions_Start.UseVisualStyleBackColor = False
    '
    'CHK_PlotFunctions_MarkerCreate
    '
    Me.CHK_PlotFunctions_MarkerCreate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHK_PlotFunctions_MarkerCreate.Location = New System.Drawing.Point(13, 87)
    Me.CHK_PlotFunctions_MarkerCreate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHK_PlotFunctions_MarkerCreate.Name = "CHK_PlotFunctions_MarkerCreate"
    Me.CHK_PlotFunctions_MarkerCreate.Size = New System.Drawing.Size(168, 25)
    Me.CHK_PlotFunctions_MarkerCreate.TabIndex = 33
    Me.CHK_PlotFunctions_MarkerCreate.Text = "Markierung erzeugen"
    Me.TTMain.SetToolTip(Me.CHK_PlotFunctions_MarkerCreate, "wenn aktiviert, dann wird im Zentrum des Raums der angegebene Block" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "vor der Plotausgabe " &
            "eingesetzt.")
    Me.CHK_PlotFunctions_MarkerCreate.UseVisualStyleBackColor = True
    '
    'TXT_PlotFunctions_FileExtension
    '
    Me.TXT_PlotFunctions_FileExtension.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_PlotFunctions_FileExtension.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_FileExtension.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_FileExtension.Location = New System.Drawing.Point(565, 53)
    Me.TXT_PlotFunctions_FileExtension.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_FileExtension.Name = "TXT_PlotFunctions_FileExtension"
    Me.TXT_PlotFunctions_FileExtension.Size = New System.Drawing.Size(50, 22)
    Me.TXT_PlotFunctions_FileExtension.TabIndex = 32
    Me.TXT_PlotFunctions_FileExtension.Text = ".plt"
    Me.TXT_PlotFunctions_FileExtension.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_FileExtension, "Dateiextension, mit der das Plotfile zu speichern ist")
    '
    'LCOMB_PlotFunctions_DestType
    '
    Me.LCOMB_PlotFunctions_DestType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LCOMB_PlotFunctions_DestType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.LCOMB_PlotFunctions_DestType.Controls.Add(Me.COMB_PlotFunctions_DestType)
    Me.LCOMB_PlotFunctions_DestType.Location = New System.Drawing.Point(347, 53)
    Me.LCOMB_PlotFunctions_DestType.Margin = New System.Windows.Forms.Padding(1, 4, 4, 4)
    Me.LCOMB_PlotFunctions_DestType.Name = "LCOMB_PlotFunctions_DestType"
    Me.LCOMB_PlotFunctions_DestType.Size = New System.Drawing.Size(216, 24)
    Me.LCOMB_PlotFunctions_DestType.TabIndex = 31
    '
    'COMB_PlotFunctions_DestType
    '
    Me.COMB_PlotFunctions_DestType.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.COMB_PlotFunctions_DestType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.COMB_PlotFunctions_DestType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.COMB_PlotFunctions_DestType.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.COMB_PlotFunctions_DestType.IntegralHeight = False
    Me.COMB_PlotFunctions_DestType.ItemHeight = 16
    Me.COMB_PlotFunctions_DestType.Items.AddRange(New Object() {"Datei", "Plotter"})
    Me.COMB_PlotFunctions_DestType.Location = New System.Drawing.Point(0, 0)
    Me.COMB_PlotFunctions_DestType.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
    Me.COMB_PlotFunctions_DestType.Name = "COMB_PlotFunctions_DestType"
    Me.COMB_PlotFunctions_DestType.Size = New System.Drawing.Size(210, 24)
    Me.COMB_PlotFunctions_DestType.Sorted = True
    Me.COMB_PlotFunctions_DestType.TabIndex = 0
    Me.TTMain.SetToolTip(Me.COMB_PlotFunctions_DestType, "Ausgabetyp zu Datei oder zu Plotter (lt. Layouteinstellung)")
    '
    'Label6
    '
    Me.Label6.Location = New System.Drawing.Point(313, 53)
    Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(41, 25)
    Me.Label6.TabIndex = 30
    Me.Label6.Text = "Ziel:"
    Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'LCOMB_PlotFunctions_ZoomScaleType
    '
    Me.LCOMB_PlotFunctions_ZoomScaleType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.LCOMB_PlotFunctions_ZoomScaleType.Controls.Add(Me.COMB_PlotFunctions_ZoomScaleType)
    Me.LCOMB_PlotFunctions_ZoomScaleType.Location = New System.Drawing.Point(252, 53)
    Me.LCOMB_PlotFunctions_ZoomScaleType.Margin = New System.Windows.Forms.Padding(1, 4, 4, 4)
    Me.LCOMB_PlotFunctions_ZoomScaleType.Name = "LCOMB_PlotFunctions_ZoomScaleType"
    Me.LCOMB_PlotFunctions_ZoomScaleType.Size = New System.Drawing.Size(53, 24)
    Me.LCOMB_PlotFunctions_ZoomScaleType.TabIndex = 29
    '
    'COMB_PlotFunctions_ZoomScaleType
    '
    Me.COMB_PlotFunctions_ZoomScaleType.Dock = System.Windows.Forms.DockStyle.Fill
    Me.COMB_PlotFunctions_ZoomScaleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.COMB_PlotFunctions_ZoomScaleType.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.COMB_PlotFunctions_ZoomScaleType.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.COMB_PlotFunctions_ZoomScaleType.IntegralHeight = False
    Me.COMB_PlotFunctions_ZoomScaleType.ItemHeight = 16
    Me.COMB_PlotFunctions_ZoomScaleType.Items.AddRange(New Object() {"X", "XP"})
    Me.COMB_PlotFunctions_ZoomScaleType.Location = New System.Drawing.Point(0, 0)
    Me.COMB_PlotFunctions_ZoomScaleType.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
    Me.COMB_PlotFunctions_ZoomScaleType.Name = "COMB_PlotFunctions_ZoomScaleType"
    Me.COMB_PlotFunctions_ZoomScaleType.Size = New System.Drawing.Size(51, 24)
    Me.COMB_PlotFunctions_ZoomScaleType.Sorted = True
    Me.COMB_PlotFunctions_ZoomScaleType.TabIndex = 0
    Me.TTMain.SetToolTip(Me.COMB_PlotFunctions_ZoomScaleType, "ZoomFaktor-Typ:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "X...relativ zu Grenzen des Raums " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "XP..bezogen auf Papierberei" &
            "chseinheiten")
    '
    'TXT_PlotFunctions_ZoomXP
    '
    Me.TXT_PlotFunctions_ZoomXP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_ZoomXP.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_ZoomXP.Location = New System.Drawing.Point(216, 53)
    Me.TXT_PlotFunctions_ZoomXP.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_ZoomXP.Name = "TXT_PlotFunctions_ZoomXP"
    Me.TXT_PlotFunctions_ZoomXP.Size = New System.Drawing.Size(34, 22)
    Me.TXT_PlotFunctions_ZoomXP.TabIndex = 27
    Me.TXT_PlotFunctions_ZoomXP.Text = "1,0"
    Me.TXT_PlotFunctions_ZoomXP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_ZoomXP, "ZoomFaktor für Ansichtsfenster." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Zuerst wird zu Raumzentrum gezoomt, dann auf den hier" &
            " angegebenen" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Ansichtsfensterskalierfaktor und -typ gerechnet.")
    '
    'Label5
    '
    Me.Label5.Location = New System.Drawing.Point(0, 53)
    Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(100, 25)
    Me.Label5.TabIndex = 26
    Me.Label5.Text = "Zoom:"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label4
    '
    Me.Label4.Location = New System.Drawing.Point(0, 26)
    Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(100, 25)
    Me.Label4.TabIndex = 25
    Me.Label4.Text = "Layout:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'LCOMB_PlotFunctions_Layout
    '
    Me.LCOMB_PlotFunctions_Layout.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LCOMB_PlotFunctions_Layout.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.LCOMB_PlotFunctions_Layout.Controls.Add(Me.COMB_PlotFunctions_Layout)
    Me.LCOMB_PlotFunctions_Layout.Location = New System.Drawing.Point(108, 26)
    Me.LCOMB_PlotFunctions_Layout.Margin = New System.Windows.Forms.Padding(1, 4, 4, 4)
    Me.LCOMB_PlotFunctions_Layout.Name = "LCOMB_PlotFunctions_Layout"
    Me.LCOMB_PlotFunctions_Layout.Size = New System.Drawing.Size(504, 24)
    Me.LCOMB_PlotFunctions_Layout.TabIndex = 23
    Me.TTMain.SetToolTip(Me.LCOMB_PlotFunctions_Layout, "Layout zum Plotten auswählen")
    '
    'COMB_PlotFunctions_Layout
    '
    Me.COMB_PlotFunctions_Layout.Dock = System.Windows.Forms.DockStyle.Fill
    Me.COMB_PlotFunctions_Layout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.COMB_PlotFunctions_Layout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.COMB_PlotFunctions_Layout.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.COMB_PlotFunctions_Layout.IntegralHeight = False
    Me.COMB_PlotFunctions_Layout.ItemHeight = 16
    Me.COMB_PlotFunctions_Layout.Location = New System.Drawing.Point(0, 0)
    Me.COMB_PlotFunctions_Layout.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
    Me.COMB_PlotFunctions_Layout.Name = "COMB_PlotFunctions_Layout"
    Me.COMB_PlotFunctions_Layout.Size = New System.Drawing.Size(502, 24)
    Me.COMB_PlotFunctions_Layout.Sorted = True
    Me.COMB_PlotFunctions_Layout.TabIndex = 0
    Me.TTMain.SetToolTip(Me.COMB_PlotFunctions_Layout, "Layout zum Plotten auswählen")
    '
    'CHKMinMax_RKVMain_Plot
    '
    Me.CHKMinMax_RKVMain_Plot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CHKMinMax_RKVMain_Plot.Appearance = System.Windows.Forms.Appearance.Button
    Me.CHKMinMax_RKVMain_Plot.BackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_Plot.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.CHKMinMax_RKVMain_Plot.FlatAppearance.BorderSize = 0
    Me.CHKMinMax_RKVMain_Plot.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_Plot.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CHKMinMax_RKVMain_Plot.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHKMinMax_RKVMain_Plot.Image = CType(resources.GetObject("CHKMinMax_RKVMain_Plot.Image"), System.Drawing.Image)
    Me.CHKMinMax_RKVMain_Plot.Location = New System.Drawing.Point(582, -1)
    Me.CHKMinMax_RKVMain_Plot.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHKMinMax_RKVMain_Plot.Name = "CHKMinMax_RKVMain_Plot"
    Me.CHKMinMax_RKVMain_Plot.Size = New System.Drawing.Size(37, 23)
    Me.CHKMinMax_RKVMain_Plot.TabIndex = 14
    Me.CHKMinMax_RKVMain_Plot.UseVisualStyleBackColor = False
    '
    'L_RKVMain_Plot
    '
    Me.L_RKVMain_Plot.BackColor = System.Drawing.SystemColors.ControlDark
    Me.L_RKVMain_Plot.Dock = System.Windows.Forms.DockStyle.Top
    Me.L_RKVMain_Plot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.L_RKVMain_Plot.ForeColor = System.Drawing.SystemColors.InactiveBorder
    Me.L_RKVMain_Plot.Location = New System.Drawing.Point(0, 0)
    Me.L_RKVMain_Plot.Margin = New System.Windows.Forms.Padding(0)
    Me.L_RKVMain_Plot.Name = "L_RKVMain_Plot"
    Me.L_RKVMain_Plot.Size = New System.Drawing.Size(614, 22)
    Me.L_RKVMain_Plot.TabIndex = 1
    Me.L_RKVMain_Plot.Text = "Plotfunktionen"
    '
    'PAN_PlotFunctions_Marker
    '
    Me.PAN_PlotFunctions_Marker.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.PAN_PlotFunctions_Marker.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PAN_PlotFunctions_Marker.Controls.Add(Me.TXT_PlotFunctions_MarkerScale)
    Me.PAN_PlotFunctions_Marker.Controls.Add(Me.L_PlotFunctions_MarkerScale)
    Me.PAN_PlotFunctions_Marker.Controls.Add(Me.TXT_PlotFunctions_MarkerLayerName)
    Me.PAN_PlotFunctions_Marker.Controls.Add(Me.Label8)
    Me.PAN_PlotFunctions_Marker.Controls.Add(Me.TXT_PlotFunctions_MarkerBlockName)
    Me.PAN_PlotFunctions_Marker.Controls.Add(Me.Label7)
    Me.PAN_PlotFunctions_Marker.Location = New System.Drawing.Point(3, 98)
    Me.PAN_PlotFunctions_Marker.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_PlotFunctions_Marker.Name = "PAN_PlotFunctions_Marker"
    Me.PAN_PlotFunctions_Marker.Size = New System.Drawing.Size(608, 70)
    Me.PAN_PlotFunctions_Marker.TabIndex = 35
    '
    'TXT_PlotFunctions_MarkerScale
    '
    Me.TXT_PlotFunctions_MarkerScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_PlotFunctions_MarkerScale.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_MarkerScale.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_MarkerScale.Location = New System.Drawing.Point(542, 16)
    Me.TXT_PlotFunctions_MarkerScale.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_MarkerScale.Name = "TXT_PlotFunctions_MarkerScale"
    Me.TXT_PlotFunctions_MarkerScale.Size = New System.Drawing.Size(62, 22)
    Me.TXT_PlotFunctions_MarkerScale.TabIndex = 39
    Me.TXT_PlotFunctions_MarkerScale.Text = "1,0"
    Me.TXT_PlotFunctions_MarkerScale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_MarkerScale, "Skalierfaktor, mit dem der Markierungsblock" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "einzusetzen ist.")
    '
    'L_PlotFunctions_MarkerScale
    '
    Me.L_PlotFunctions_MarkerScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.L_PlotFunctions_MarkerScale.Location = New System.Drawing.Point(454, 16)
    Me.L_PlotFunctions_MarkerScale.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.L_PlotFunctions_MarkerScale.Name = "L_PlotFunctions_MarkerScale"
    Me.L_PlotFunctions_MarkerScale.Size = New System.Drawing.Size(100, 25)
    Me.L_PlotFunctions_MarkerScale.TabIndex = 38
    Me.L_PlotFunctions_MarkerScale.Text = "Skalierung:"
    Me.L_PlotFunctions_MarkerScale.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'TXT_PlotFunctions_MarkerLayerName
    '
    Me.TXT_PlotFunctions_MarkerLayerName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_PlotFunctions_MarkerLayerName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_MarkerLayerName.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_MarkerLayerName.Location = New System.Drawing.Point(104, 42)
    Me.TXT_PlotFunctions_MarkerLayerName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_MarkerLayerName.Name = "TXT_PlotFunctions_MarkerLayerName"
    Me.TXT_PlotFunctions_MarkerLayerName.Size = New System.Drawing.Size(504, 22)
    Me.TXT_PlotFunctions_MarkerLayerName.TabIndex = 37
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_MarkerLayerName, "Dateiname der RKV-Konfigurationsdatenbank")
    '
    'Label8
    '
    Me.Label8.Location = New System.Drawing.Point(5, 42)
    Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(100, 25)
    Me.Label8.TabIndex = 36
    Me.Label8.Text = "LayerName:"
    Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'TXT_PlotFunctions_MarkerBlockName
    '
    Me.TXT_PlotFunctions_MarkerBlockName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.TXT_PlotFunctions_MarkerBlockName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.TXT_PlotFunctions_MarkerBlockName.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.TXT_PlotFunctions_MarkerBlockName.Location = New System.Drawing.Point(104, 16)
    Me.TXT_PlotFunctions_MarkerBlockName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.TXT_PlotFunctions_MarkerBlockName.Name = "TXT_PlotFunctions_MarkerBlockName"
    Me.TXT_PlotFunctions_MarkerBlockName.Size = New System.Drawing.Size(344, 22)
    Me.TXT_PlotFunctions_MarkerBlockName.TabIndex = 34
    Me.TTMain.SetToolTip(Me.TXT_PlotFunctions_MarkerBlockName, "Dateiname der RKV-Konfigurationsdatenbank")
    '
    'Label7
    '
    Me.Label7.Location = New System.Drawing.Point(5, 16)
    Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(100, 25)
    Me.Label7.TabIndex = 35
    Me.Label7.Text = "BlockName:"
    Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'PAN_RKVMain_Config
    '
    Me.PAN_RKVMain_Config.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.PAN_RKVMain_Config.Controls.Add(Me.CMD_HELP)
    Me.PAN_RKVMain_Config.Controls.Add(Me.CMB_RKVConfig_MdbFullFileName)
    Me.PAN_RKVMain_Config.Controls.Add(Me.LCOMB_RKVConfig_Selected)
    Me.PAN_RKVMain_Config.Controls.Add(Me.lblConfig)
    Me.PAN_RKVMain_Config.Controls.Add(Me.CMD_RKVConfig_MdbSelect)
    Me.PAN_RKVMain_Config.Controls.Add(Me.lblConfigDB)
    Me.PAN_RKVMain_Config.Controls.Add(Me.CHKMinMax_RKVMain_Config)
    Me.PAN_RKVMain_Config.Controls.Add(Me.L_RKVMain_Config)
    Me.PAN_RKVMain_Config.Dock = System.Windows.Forms.DockStyle.Top
    Me.PAN_RKVMain_Config.Location = New System.Drawing.Point(0, 7)
    Me.PAN_RKVMain_Config.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_RKVMain_Config.Name = "PAN_RKVMain_Config"
    Me.PAN_RKVMain_Config.Size = New System.Drawing.Size(616, 84)
    Me.PAN_RKVMain_Config.TabIndex = 22
    '
    'CMD_HELP
    '
    Me.CMD_HELP.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_HELP.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_HELP.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_HELP.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_HELP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_HELP.Image = CType(resources.GetObject("CMD_HELP.Image"), System.Drawing.Image)
    Me.CMD_HELP.Location = New System.Drawing.Point(582, 55)
    Me.CMD_HELP.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_HELP.Name = "CMD_HELP"
    Me.CMD_HELP.Size = New System.Drawing.Size(32, 26)
    Me.CMD_HELP.TabIndex = 24
    Me.TTMain.SetToolTip(Me.CMD_HELP, "Onlinehilfe")
    Me.CMD_HELP.UseVisualStyleBackColor = False
    '
    'CMB_RKVConfig_MdbFullFileName
    '
    Me.CMB_RKVConfig_MdbFullFileName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMB_RKVConfig_MdbFullFileName.DisplayMember = "Name"
    Me.CMB_RKVConfig_MdbFullFileName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMB_RKVConfig_MdbFullFileName.FormattingEnabled = True
    Me.CMB_RKVConfig_MdbFullFileName.Location = New System.Drawing.Point(108, 27)
    Me.CMB_RKVConfig_MdbFullFileName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CMB_RKVConfig_MdbFullFileName.Name = "CMB_RKVConfig_MdbFullFileName"
    Me.CMB_RKVConfig_MdbFullFileName.Size = New System.Drawing.Size(473, 24)
    Me.CMB_RKVConfig_MdbFullFileName.TabIndex = 23
    '
    'LCOMB_RKVConfig_Selected
    '
    Me.LCOMB_RKVConfig_Selected.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.LCOMB_RKVConfig_Selected.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.LCOMB_RKVConfig_Selected.Controls.Add(Me.COMB_RKVConfig_Selected)
    Me.LCOMB_RKVConfig_Selected.Location = New System.Drawing.Point(108, 54)
    Me.LCOMB_RKVConfig_Selected.Margin = New System.Windows.Forms.Padding(1, 4, 4, 4)
    Me.LCOMB_RKVConfig_Selected.Name = "LCOMB_RKVConfig_Selected"
    Me.LCOMB_RKVConfig_Selected.Size = New System.Drawing.Size(472, 24)
    Me.LCOMB_RKVConfig_Selected.TabIndex = 22
    '
    'COMB_RKVConfig_Selected
    '
    Me.COMB_RKVConfig_Selected.Dock = System.Windows.Forms.DockStyle.Fill
    Me.COMB_RKVConfig_Selected.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.COMB_RKVConfig_Selected.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.COMB_RKVConfig_Selected.ForeColor = System.Drawing.SystemColors.MenuHighlight
    Me.COMB_RKVConfig_Selected.IntegralHeight = False
    Me.COMB_RKVConfig_Selected.ItemHeight = 16
    Me.COMB_RKVConfig_Selected.Location = New System.Drawing.Point(0, 0)
    Me.COMB_RKVConfig_Selected.Margin = New System.Windows.Forms.Padding(0, 4, 4, 4)
    Me.COMB_RKVConfig_Selected.Name = "COMB_RKVConfig_Selected"
    Me.COMB_RKVConfig_Selected.Size = New System.Drawing.Size(470, 24)
    Me.COMB_RKVConfig_Selected.Sorted = True
    Me.COMB_RKVConfig_Selected.TabIndex = 0
    Me.TTMain.SetToolTip(Me.COMB_RKVConfig_Selected, "Konfiguration wählen (vorzugsweise für Importeinstellung)")
    '
    'lblConfig
    '
    Me.lblConfig.Location = New System.Drawing.Point(0, 54)
    Me.lblConfig.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblConfig.Name = "lblConfig"
    Me.lblConfig.Size = New System.Drawing.Size(100, 25)
    Me.lblConfig.TabIndex = 21
    Me.lblConfig.Text = "Konfiguration:"
    Me.lblConfig.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'CMD_RKVConfig_MdbSelect
    '
    Me.CMD_RKVConfig_MdbSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CMD_RKVConfig_MdbSelect.BackColor = System.Drawing.SystemColors.Control
    Me.CMD_RKVConfig_MdbSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
    Me.CMD_RKVConfig_MdbSelect.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CMD_RKVConfig_MdbSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CMD_RKVConfig_MdbSelect.Image = CType(resources.GetObject("CMD_RKVConfig_MdbSelect.Image"), System.Drawing.Image)
    Me.CMD_RKVConfig_MdbSelect.Location = New System.Drawing.Point(582, 27)
    Me.CMD_RKVConfig_MdbSelect.Margin = New System.Windows.Forms.Padding(1)
    Me.CMD_RKVConfig_MdbSelect.Name = "CMD_RKVConfig_MdbSelect"
    Me.CMD_RKVConfig_MdbSelect.Size = New System.Drawing.Size(32, 26)
    Me.CMD_RKVConfig_MdbSelect.TabIndex = 20
    Me.TTMain.SetToolTip(Me.CMD_RKVConfig_MdbSelect, "RKV-Konfigurationsdatenbank auswählen")
    Me.CMD_RKVConfig_MdbSelect.UseVisualStyleBackColor = False
    '
    'lblConfigDB
    '
    Me.lblConfigDB.Location = New System.Drawing.Point(0, 27)
    Me.lblConfigDB.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
    Me.lblConfigDB.Name = "lblConfigDB"
    Me.lblConfigDB.Size = New System.Drawing.Size(100, 25)
    Me.lblConfigDB.TabIndex = 19
    Me.lblConfigDB.Text = "KonfigDB:"
    Me.lblConfigDB.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'CHKMinMax_RKVMain_Config
    '
    Me.CHKMinMax_RKVMain_Config.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.CHKMinMax_RKVMain_Config.Appearance = System.Windows.Forms.Appearance.Button
    Me.CHKMinMax_RKVMain_Config.BackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_Config.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
    Me.CHKMinMax_RKVMain_Config.FlatAppearance.BorderSize = 0
    Me.CHKMinMax_RKVMain_Config.FlatAppearance.CheckedBackColor = System.Drawing.SystemColors.ControlDark
    Me.CHKMinMax_RKVMain_Config.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
    Me.CHKMinMax_RKVMain_Config.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.CHKMinMax_RKVMain_Config.Image = CType(resources.GetObject("CHKMinMax_RKVMain_Config.Image"), System.Drawing.Image)
    Me.CHKMinMax_RKVMain_Config.Location = New System.Drawing.Point(582, -1)
    Me.CHKMinMax_RKVMain_Config.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.CHKMinMax_RKVMain_Config.Name = "CHKMinMax_RKVMain_Config"
    Me.CHKMinMax_RKVMain_Config.Size = New System.Drawing.Size(37, 23)
    Me.CHKMinMax_RKVMain_Config.TabIndex = 14
    Me.CHKMinMax_RKVMain_Config.UseVisualStyleBackColor = False
    '
    'L_RKVMain_Config
    '
    Me.L_RKVMain_Config.BackColor = System.Drawing.SystemColors.ControlDark
    Me.L_RKVMain_Config.Dock = System.Windows.Forms.DockStyle.Top
    Me.L_RKVMain_Config.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.L_RKVMain_Config.ForeColor = System.Drawing.SystemColors.InactiveBorder
    Me.L_RKVMain_Config.Location = New System.Drawing.Point(0, 0)
    Me.L_RKVMain_Config.Margin = New System.Windows.Forms.Padding(0)
    Me.L_RKVMain_Config.Name = "L_RKVMain_Config"
    Me.L_RKVMain_Config.Size = New System.Drawing.Size(614, 22)
    Me.L_RKVMain_Config.TabIndex = 1
    Me.L_RKVMain_Config.Text = "RKV-Basiseinstellungen"
    '
    'PAN_Dist00
    '
    Me.PAN_Dist00.Dock = System.Windows.Forms.DockStyle.Top
    Me.PAN_Dist00.Location = New System.Drawing.Point(0, 91)
    Me.PAN_Dist00.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.PAN_Dist00.Name = "PAN_Dist00"
    Me.PAN_Dist00.Size = New System.Drawing.Size(616, 5)
    Me.PAN_Dist00.TabIndex = 23
    '
    'UC_RKVMainUI
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoScroll = True
    Me.AutoScrollMinSize = New System.Drawing.Size(0, 350)
    Me.Controls.Add(Me.PAN_RKVMain_Import)
    Me.Controls.Add(Me.PAN_Dist01)
    Me.Controls.Add(Me.PAN_RKVMain_Plot)
    Me.Controls.Add(Me.PAN_Dist02)
    Me.Controls.Add(Me.PAN_Dist00)
    Me.Controls.Add(Me.PAN_RKVMain_Config)
    Me.Controls.Add(Me.PAN_DistTop)
    Me.Controls.Add(Me.PAN_RKVMain_AddFunctions)
    Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
    Me.MinimumSize = New System.Drawing.Size(0, 431)
    Me.Name = "UC_RKVMainUI"
    Me.Size = New System.Drawing.Size(616, 902)
    Me.PAN_RKVMain_Import.ResumeLayout(False)
    Me.PAN_RKVImportA.ResumeLayout(False)
    Me.Panel5.ResumeLayout(False)
    Me.PAN_RKVImportB.ResumeLayout(False)
    Me.PAN_RKVImportB.PerformLayout()
    Me.cmsPruef.ResumeLayout(False)
    Me.PAN_RKVMain_AddFunctions.ResumeLayout(False)
    Me.Panel6.ResumeLayout(False)
    Me.PAN_RKVMain_Plot.ResumeLayout(False)
    Me.PAN_RKVMain_Plot.PerformLayout()
    Me.PAN_PlotFunctions_RaumFilter.ResumeLayout(False)
    Me.PAN_PlotFunctions_RaumFilter.PerformLayout()
    Me.LCOMB_PlotFunctions_ZoomTo.ResumeLayout(False)
    Me.LCOMB_PlotFunctions_DestType.ResumeLayout(False)
    Me.LCOMB_PlotFunctions_ZoomScaleType.ResumeLayout(False)
    Me.LCOMB_PlotFunctions_Layout.ResumeLayout(False)
    Me.PAN_PlotFunctions_Marker.ResumeLayout(False)
    Me.PAN_PlotFunctions_Marker.PerformLayout()
    Me.PAN_RKVMain_Config.ResumeLayout(False)
    Me.LCOMB_RKVConfig_Selected.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

End Class
