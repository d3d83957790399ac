<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_RKVDevEnv
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC_RKVDevEnv))
        Me.PAN_DistTop = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CMD_Clear_all_IDs = New System.Windows.Forms.Button()
        Me.cmd_StartKonfigurator = New System.Windows.Forms.Button()
        Me.cmdGenerateGraph = New System.Windows.Forms.Button()
        Me.cmd_InsertUebernahmeBlk = New System.Windows.Forms.Button()
        Me.cmd_Zu_Raum_ID_Basepoint = New System.Windows.Forms.Button()
        Me.cmdFindLayouts = New System.Windows.Forms.Button()
        Me.cmdGotoLayout = New System.Windows.Forms.Button()
        Me.cmbLayouts = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Cmd_LoadImportExportUtility = New System.Windows.Forms.Button()
        Me.TXT_DevEnv_AppVersion = New System.Windows.Forms.TextBox()
        Me.TXT_DevEnv_AppName = New System.Windows.Forms.TextBox()
        Me.PAN_Dist00 = New System.Windows.Forms.Panel()
        Me.cmdRepPolysBrics = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_DistTop
        '
        Me.PAN_DistTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_DistTop.Location = New System.Drawing.Point(0, 0)
        Me.PAN_DistTop.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PAN_DistTop.Name = "PAN_DistTop"
        Me.PAN_DistTop.Size = New System.Drawing.Size(631, 7)
        Me.PAN_DistTop.TabIndex = 19
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cmdRepPolysBrics)
        Me.Panel1.Controls.Add(Me.CMD_Clear_all_IDs)
        Me.Panel1.Controls.Add(Me.cmd_StartKonfigurator)
        Me.Panel1.Controls.Add(Me.cmdGenerateGraph)
        Me.Panel1.Controls.Add(Me.cmd_InsertUebernahmeBlk)
        Me.Panel1.Controls.Add(Me.cmd_Zu_Raum_ID_Basepoint)
        Me.Panel1.Controls.Add(Me.cmdFindLayouts)
        Me.Panel1.Controls.Add(Me.cmdGotoLayout)
        Me.Panel1.Controls.Add(Me.cmbLayouts)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 7)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(631, 625)
        Me.Panel1.TabIndex = 20
        '
        'CMD_Clear_all_IDs
        '
        Me.CMD_Clear_all_IDs.Location = New System.Drawing.Point(1, 212)
        Me.CMD_Clear_all_IDs.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.CMD_Clear_all_IDs.Name = "CMD_Clear_all_IDs"
        Me.CMD_Clear_all_IDs.Size = New System.Drawing.Size(248, 38)
        Me.CMD_Clear_all_IDs.TabIndex = 7
        Me.CMD_Clear_all_IDs.Text = "Alle IDs leeren"
        Me.CMD_Clear_all_IDs.UseVisualStyleBackColor = True
        '
        'cmd_StartKonfigurator
        '
        Me.cmd_StartKonfigurator.Location = New System.Drawing.Point(4, 169)
        Me.cmd_StartKonfigurator.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmd_StartKonfigurator.Name = "cmd_StartKonfigurator"
        Me.cmd_StartKonfigurator.Size = New System.Drawing.Size(248, 38)
        Me.cmd_StartKonfigurator.TabIndex = 6
        Me.cmd_StartKonfigurator.Text = "Konfigurator starten"
        Me.cmd_StartKonfigurator.UseVisualStyleBackColor = True
        '
        'cmdGenerateGraph
        '
        Me.cmdGenerateGraph.Location = New System.Drawing.Point(4, 126)
        Me.cmdGenerateGraph.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdGenerateGraph.Name = "cmdGenerateGraph"
        Me.cmdGenerateGraph.Size = New System.Drawing.Size(248, 38)
        Me.cmdGenerateGraph.TabIndex = 5
        Me.cmdGenerateGraph.Text = "Webplan erstellen"
        Me.cmdGenerateGraph.UseVisualStyleBackColor = True
        Me.cmdGenerateGraph.Visible = False
        '
        'cmd_InsertUebernahmeBlk
        '
        Me.cmd_InsertUebernahmeBlk.Location = New System.Drawing.Point(4, 82)
        Me.cmd_InsertUebernahmeBlk.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmd_InsertUebernahmeBlk.Name = "cmd_InsertUebernahmeBlk"
        Me.cmd_InsertUebernahmeBlk.Size = New System.Drawing.Size(248, 38)
        Me.cmd_InsertUebernahmeBlk.TabIndex = 4
        Me.cmd_InsertUebernahmeBlk.Text = "Uebernahmeblock setzen"
        Me.cmd_InsertUebernahmeBlk.UseVisualStyleBackColor = True
        '
        'cmd_Zu_Raum_ID_Basepoint
        '
        Me.cmd_Zu_Raum_ID_Basepoint.Location = New System.Drawing.Point(4, 41)
        Me.cmd_Zu_Raum_ID_Basepoint.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmd_Zu_Raum_ID_Basepoint.Name = "cmd_Zu_Raum_ID_Basepoint"
        Me.cmd_Zu_Raum_ID_Basepoint.Size = New System.Drawing.Size(248, 38)
        Me.cmd_Zu_Raum_ID_Basepoint.TabIndex = 3
        Me.cmd_Zu_Raum_ID_Basepoint.Text = "ZU_RAUM_ID auf Basispunkt"
        Me.cmd_Zu_Raum_ID_Basepoint.UseVisualStyleBackColor = True
        '
        'cmdFindLayouts
        '
        Me.cmdFindLayouts.Location = New System.Drawing.Point(4, 6)
        Me.cmdFindLayouts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdFindLayouts.Name = "cmdFindLayouts"
        Me.cmdFindLayouts.Size = New System.Drawing.Size(44, 28)
        Me.cmdFindLayouts.TabIndex = 2
        Me.cmdFindLayouts.Text = "Laden"
        Me.cmdFindLayouts.UseVisualStyleBackColor = True
        Me.cmdFindLayouts.Visible = False
        '
        'cmdGotoLayout
        '
        Me.cmdGotoLayout.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGotoLayout.Location = New System.Drawing.Point(522, 6)
        Me.cmdGotoLayout.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdGotoLayout.Name = "cmdGotoLayout"
        Me.cmdGotoLayout.Size = New System.Drawing.Size(100, 28)
        Me.cmdGotoLayout.TabIndex = 1
        Me.cmdGotoLayout.Text = "Aktivieren"
        Me.cmdGotoLayout.UseVisualStyleBackColor = True
        '
        'cmbLayouts
        '
        Me.cmbLayouts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbLayouts.DisplayMember = "Layoutname"
        Me.cmbLayouts.FormattingEnabled = True
        Me.cmbLayouts.Location = New System.Drawing.Point(60, 6)
        Me.cmbLayouts.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmbLayouts.Name = "cmbLayouts"
        Me.cmbLayouts.Size = New System.Drawing.Size(453, 24)
        Me.cmbLayouts.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.Cmd_LoadImportExportUtility)
        Me.Panel2.Controls.Add(Me.TXT_DevEnv_AppVersion)
        Me.Panel2.Controls.Add(Me.TXT_DevEnv_AppName)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 637)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(631, 29)
        Me.Panel2.TabIndex = 21
        '
        'Cmd_LoadImportExportUtility
        '
        Me.Cmd_LoadImportExportUtility.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cmd_LoadImportExportUtility.BackColor = System.Drawing.SystemColors.Control
        Me.Cmd_LoadImportExportUtility.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.Cmd_LoadImportExportUtility.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.Cmd_LoadImportExportUtility.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Cmd_LoadImportExportUtility.Image = CType(resources.GetObject("Cmd_LoadImportExportUtility.Image"), System.Drawing.Image)
        Me.Cmd_LoadImportExportUtility.Location = New System.Drawing.Point(596, 0)
        Me.Cmd_LoadImportExportUtility.Margin = New System.Windows.Forms.Padding(1)
        Me.Cmd_LoadImportExportUtility.Name = "Cmd_LoadImportExportUtility"
        Me.Cmd_LoadImportExportUtility.Size = New System.Drawing.Size(32, 26)
        Me.Cmd_LoadImportExportUtility.TabIndex = 31
        Me.Cmd_LoadImportExportUtility.UseVisualStyleBackColor = False
        '
        'TXT_DevEnv_AppVersion
        '
        Me.TXT_DevEnv_AppVersion.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_DevEnv_AppVersion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_DevEnv_AppVersion.Location = New System.Drawing.Point(271, 1)
        Me.TXT_DevEnv_AppVersion.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TXT_DevEnv_AppVersion.Name = "TXT_DevEnv_AppVersion"
        Me.TXT_DevEnv_AppVersion.Size = New System.Drawing.Size(318, 22)
        Me.TXT_DevEnv_AppVersion.TabIndex = 4
        '
        'TXT_DevEnv_AppName
        '
        Me.TXT_DevEnv_AppName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_DevEnv_AppName.Location = New System.Drawing.Point(3, 1)
        Me.TXT_DevEnv_AppName.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.TXT_DevEnv_AppName.Name = "TXT_DevEnv_AppName"
        Me.TXT_DevEnv_AppName.Size = New System.Drawing.Size(263, 22)
        Me.TXT_DevEnv_AppName.TabIndex = 3
        '
        'PAN_Dist00
        '
        Me.PAN_Dist00.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_Dist00.Location = New System.Drawing.Point(0, 632)
        Me.PAN_Dist00.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.PAN_Dist00.Name = "PAN_Dist00"
        Me.PAN_Dist00.Size = New System.Drawing.Size(631, 5)
        Me.PAN_Dist00.TabIndex = 24
        '
        'cmdRepPolysBrics
        '
        Me.cmdRepPolysBrics.Location = New System.Drawing.Point(2, 254)
        Me.cmdRepPolysBrics.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdRepPolysBrics.Name = "cmdRepPolysBrics"
        Me.cmdRepPolysBrics.Size = New System.Drawing.Size(248, 38)
        Me.cmdRepPolysBrics.TabIndex = 8
        Me.cmdRepPolysBrics.Text = "BricsCAD breite Polys reparieren"
        Me.cmdRepPolysBrics.UseVisualStyleBackColor = True
        '
        'UC_RKVDevEnv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PAN_Dist00)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.PAN_DistTop)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Name = "UC_RKVDevEnv"
        Me.Size = New System.Drawing.Size(631, 666)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PAN_DistTop As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TXT_DevEnv_AppVersion As System.Windows.Forms.TextBox
    Friend WithEvents TXT_DevEnv_AppName As System.Windows.Forms.TextBox
    Friend WithEvents PAN_Dist00 As System.Windows.Forms.Panel
    Friend WithEvents Cmd_LoadImportExportUtility As System.Windows.Forms.Button
    Friend WithEvents cmdGotoLayout As System.Windows.Forms.Button
    Friend WithEvents cmbLayouts As System.Windows.Forms.ComboBox
    Friend WithEvents cmdFindLayouts As System.Windows.Forms.Button
    Friend WithEvents cmd_Zu_Raum_ID_Basepoint As System.Windows.Forms.Button
    Friend WithEvents cmd_InsertUebernahmeBlk As System.Windows.Forms.Button
    Friend WithEvents cmdGenerateGraph As System.Windows.Forms.Button
    Friend WithEvents cmd_StartKonfigurator As System.Windows.Forms.Button
    Friend WithEvents CMD_Clear_all_IDs As System.Windows.Forms.Button
    Friend WithEvents cmdRepPolysBrics As System.Windows.Forms.Button
End Class
