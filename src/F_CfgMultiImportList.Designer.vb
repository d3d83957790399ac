<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_CfgMultiImportList
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(F_CfgMultiImportList))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmb_SearchDepth = New System.Windows.Forms.ComboBox()
        Me.txt_MultiImportPath_Select = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TREE_FILES = New System.Windows.Forms.TreeView()
        Me.imglst_Treeview = New System.Windows.Forms.ImageList(Me.components)
        Me.CMD_OK = New System.Windows.Forms.Button()
        Me.cmd_Cancel = New System.Windows.Forms.Button()
        Me.chk_RebuildStructure = New System.Windows.Forms.CheckBox()
        Me.txt_MultiImportPath = New System.Windows.Forms.TextBox()
        Me.cmd_SelectAll = New System.Windows.Forms.Button()
        Me.cmd_DeselectAll = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Pfad"
        '
        'cmb_SearchDepth
        '
        Me.cmb_SearchDepth.DisplayMember = "Descr"
        Me.cmb_SearchDepth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_SearchDepth.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmb_SearchDepth.FormattingEnabled = True
        Me.cmb_SearchDepth.Location = New System.Drawing.Point(57, 37)
        Me.cmb_SearchDepth.Name = "cmb_SearchDepth"
        Me.cmb_SearchDepth.Size = New System.Drawing.Size(312, 21)
        Me.cmb_SearchDepth.TabIndex = 1
        Me.cmb_SearchDepth.ValueMember = "Depth"
        '
        'txt_MultiImportPath_Select
        '
        Me.txt_MultiImportPath_Select.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_MultiImportPath_Select.BackColor = System.Drawing.SystemColors.Control
        Me.txt_MultiImportPath_Select.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.txt_MultiImportPath_Select.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.txt_MultiImportPath_Select.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.txt_MultiImportPath_Select.Image = CType(resources.GetObject("txt_MultiImportPath_Select.Image"), System.Drawing.Image)
        Me.txt_MultiImportPath_Select.Location = New System.Drawing.Point(568, 11)
        Me.txt_MultiImportPath_Select.Margin = New System.Windows.Forms.Padding(1)
        Me.txt_MultiImportPath_Select.Name = "txt_MultiImportPath_Select"
        Me.txt_MultiImportPath_Select.Size = New System.Drawing.Size(24, 21)
        Me.txt_MultiImportPath_Select.TabIndex = 23
        Me.txt_MultiImportPath_Select.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Tiefe"
        '
        'TREE_FILES
        '
        Me.TREE_FILES.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TREE_FILES.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TREE_FILES.CheckBoxes = True
        Me.TREE_FILES.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.TREE_FILES.FullRowSelect = True
        Me.TREE_FILES.ImageIndex = 0
        Me.TREE_FILES.ImageList = Me.imglst_Treeview
        Me.TREE_FILES.Location = New System.Drawing.Point(57, 64)
        Me.TREE_FILES.Name = "TREE_FILES"
        Me.TREE_FILES.SelectedImageIndex = 0
        Me.TREE_FILES.Size = New System.Drawing.Size(535, 252)
        Me.TREE_FILES.TabIndex = 26
        '
        'imglst_Treeview
        '
        Me.imglst_Treeview.ImageStream = CType(resources.GetObject("imglst_Treeview.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imglst_Treeview.TransparentColor = System.Drawing.Color.Transparent
        Me.imglst_Treeview.Images.SetKeyName(0, "DIR")
        Me.imglst_Treeview.Images.SetKeyName(1, "DWG")
        '
        'CMD_OK
        '
        Me.CMD_OK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_OK.BackColor = System.Drawing.SystemColors.Control
        Me.CMD_OK.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_OK.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.CMD_OK.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_OK.Location = New System.Drawing.Point(480, 320)
        Me.CMD_OK.Margin = New System.Windows.Forms.Padding(1)
        Me.CMD_OK.Name = "CMD_OK"
        Me.CMD_OK.Size = New System.Drawing.Size(112, 22)
        Me.CMD_OK.TabIndex = 27
        Me.CMD_OK.Text = "OK"
        Me.CMD_OK.UseVisualStyleBackColor = False
        '
        'cmd_Cancel
        '
        Me.cmd_Cancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_Cancel.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_Cancel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.cmd_Cancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_Cancel.Location = New System.Drawing.Point(366, 320)
        Me.cmd_Cancel.Margin = New System.Windows.Forms.Padding(1)
        Me.cmd_Cancel.Name = "cmd_Cancel"
        Me.cmd_Cancel.Size = New System.Drawing.Size(112, 22)
        Me.cmd_Cancel.TabIndex = 28
        Me.cmd_Cancel.Text = "Abbrechen"
        Me.cmd_Cancel.UseVisualStyleBackColor = False
        '
        'chk_RebuildStructure
        '
        Me.chk_RebuildStructure.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chk_RebuildStructure.AutoSize = True
        Me.chk_RebuildStructure.Location = New System.Drawing.Point(57, 320)
        Me.chk_RebuildStructure.Name = "chk_RebuildStructure"
        Me.chk_RebuildStructure.Size = New System.Drawing.Size(194, 17)
        Me.chk_RebuildStructure.TabIndex = 29
        Me.chk_RebuildStructure.Text = "Struktur im Ausgabeordner abbilden"
        Me.chk_RebuildStructure.UseVisualStyleBackColor = True
        '
        'txt_MultiImportPath
        '
        Me.txt_MultiImportPath.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_MultiImportPath.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_MultiImportPath.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "RKVImport_MultiimpPath", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.txt_MultiImportPath.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.txt_MultiImportPath.Location = New System.Drawing.Point(57, 11)
        Me.txt_MultiImportPath.Name = "txt_MultiImportPath"
        Me.txt_MultiImportPath.Size = New System.Drawing.Size(511, 20)
        Me.txt_MultiImportPath.TabIndex = 24
        Me.txt_MultiImportPath.Text = My.MySettings.Default.RKVImport_MultiimpPath
        '
        'cmd_SelectAll
        '
        Me.cmd_SelectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_SelectAll.BackgroundImage = CType(resources.GetObject("cmd_SelectAll.BackgroundImage"), System.Drawing.Image)
        Me.cmd_SelectAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmd_SelectAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_SelectAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.cmd_SelectAll.Location = New System.Drawing.Point(31, 64)
        Me.cmd_SelectAll.Margin = New System.Windows.Forms.Padding(1)
        Me.cmd_SelectAll.Name = "cmd_SelectAll"
        Me.cmd_SelectAll.Size = New System.Drawing.Size(22, 22)
        Me.cmd_SelectAll.TabIndex = 30
        Me.cmd_SelectAll.UseVisualStyleBackColor = False
        '
        'cmd_DeselectAll
        '
        Me.cmd_DeselectAll.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_DeselectAll.BackgroundImage = CType(resources.GetObject("cmd_DeselectAll.BackgroundImage"), System.Drawing.Image)
        Me.cmd_DeselectAll.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmd_DeselectAll.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_DeselectAll.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.cmd_DeselectAll.Location = New System.Drawing.Point(31, 88)
        Me.cmd_DeselectAll.Margin = New System.Windows.Forms.Padding(1)
        Me.cmd_DeselectAll.Name = "cmd_DeselectAll"
        Me.cmd_DeselectAll.Size = New System.Drawing.Size(22, 22)
        Me.cmd_DeselectAll.TabIndex = 31
        Me.cmd_DeselectAll.UseVisualStyleBackColor = False
        '
        'F_CfgMultiImportList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(595, 349)
        Me.Controls.Add(Me.cmd_DeselectAll)
        Me.Controls.Add(Me.cmd_SelectAll)
        Me.Controls.Add(Me.chk_RebuildStructure)
        Me.Controls.Add(Me.cmd_Cancel)
        Me.Controls.Add(Me.CMD_OK)
        Me.Controls.Add(Me.TREE_FILES)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txt_MultiImportPath)
        Me.Controls.Add(Me.txt_MultiImportPath_Select)
        Me.Controls.Add(Me.cmb_SearchDepth)
        Me.Controls.Add(Me.Label1)
        Me.Name = "F_CfgMultiImportList"
        Me.Text = "MultiImport Liste konfigurieren"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmb_SearchDepth As System.Windows.Forms.ComboBox
    Friend WithEvents txt_MultiImportPath As System.Windows.Forms.TextBox
    Friend WithEvents txt_MultiImportPath_Select As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TREE_FILES As System.Windows.Forms.TreeView
    Friend WithEvents imglst_Treeview As System.Windows.Forms.ImageList
    Friend WithEvents CMD_OK As System.Windows.Forms.Button
    Friend WithEvents cmd_Cancel As System.Windows.Forms.Button
    Friend WithEvents chk_RebuildStructure As System.Windows.Forms.CheckBox
    Friend WithEvents cmd_SelectAll As System.Windows.Forms.Button
    Friend WithEvents cmd_DeselectAll As System.Windows.Forms.Button
End Class
