<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_RKVDoxConn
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
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cmd_LoadChanges = New System.Windows.Forms.Button()
        Me.dgChanges = New System.Windows.Forms.DataGridView()
        Me.ELEMENT_NAME = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.VALUE_STRING = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NEW_VALUE_STRING = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btn_DB_export_test = New System.Windows.Forms.Button()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.dgChanges, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.cmd_LoadChanges)
        Me.Panel1.Controls.Add(Me.dgChanges)
        Me.Panel1.Controls.Add(Me.btn_DB_export_test)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(631, 666)
        Me.Panel1.TabIndex = 21
        '
        'cmd_LoadChanges
        '
        Me.cmd_LoadChanges.BackColor = System.Drawing.SystemColors.Control
        Me.cmd_LoadChanges.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.cmd_LoadChanges.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.cmd_LoadChanges.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmd_LoadChanges.Location = New System.Drawing.Point(12, 65)
        Me.cmd_LoadChanges.Margin = New System.Windows.Forms.Padding(1)
        Me.cmd_LoadChanges.Name = "cmd_LoadChanges"
        Me.cmd_LoadChanges.Size = New System.Drawing.Size(180, 27)
        Me.cmd_LoadChanges.TabIndex = 38
        Me.cmd_LoadChanges.Text = "Änderungsdaten laden"
        Me.cmd_LoadChanges.UseVisualStyleBackColor = False
        '
        'dgChanges
        '
        Me.dgChanges.AllowUserToOrderColumns = True
        Me.dgChanges.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgChanges.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgChanges.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ELEMENT_NAME, Me.VALUE_STRING, Me.NEW_VALUE_STRING})
        Me.dgChanges.Location = New System.Drawing.Point(12, 96)
        Me.dgChanges.Name = "dgChanges"
        Me.dgChanges.ReadOnly = True
        Me.dgChanges.RowHeadersWidth = 51
        Me.dgChanges.RowTemplate.Height = 24
        Me.dgChanges.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgChanges.Size = New System.Drawing.Size(614, 565)
        Me.dgChanges.TabIndex = 37
        '
        'ELEMENT_NAME
        '
        Me.ELEMENT_NAME.DataPropertyName = "ELEMENT_NAME"
        Me.ELEMENT_NAME.HeaderText = "Attributsname"
        Me.ELEMENT_NAME.MinimumWidth = 6
        Me.ELEMENT_NAME.Name = "ELEMENT_NAME"
        Me.ELEMENT_NAME.ReadOnly = True
        Me.ELEMENT_NAME.Width = 125
        '
        'VALUE_STRING
        '
        Me.VALUE_STRING.DataPropertyName = "VALUE_STRING"
        Me.VALUE_STRING.HeaderText = "Alter Wert"
        Me.VALUE_STRING.MinimumWidth = 6
        Me.VALUE_STRING.Name = "VALUE_STRING"
        Me.VALUE_STRING.ReadOnly = True
        Me.VALUE_STRING.Width = 125
        '
        'NEW_VALUE_STRING
        '
        Me.NEW_VALUE_STRING.DataPropertyName = "NEW_VALUE_STRING"
        Me.NEW_VALUE_STRING.HeaderText = "Neuer Wert"
        Me.NEW_VALUE_STRING.MinimumWidth = 6
        Me.NEW_VALUE_STRING.Name = "NEW_VALUE_STRING"
        Me.NEW_VALUE_STRING.ReadOnly = True
        Me.NEW_VALUE_STRING.Width = 125
        '
        'btn_DB_export_test
        '
        Me.btn_DB_export_test.BackColor = System.Drawing.SystemColors.Control
        Me.btn_DB_export_test.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.btn_DB_export_test.FlatAppearance.MouseOverBackColor = System.Drawing.Color.SkyBlue
        Me.btn_DB_export_test.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_DB_export_test.Location = New System.Drawing.Point(12, 14)
        Me.btn_DB_export_test.Margin = New System.Windows.Forms.Padding(1)
        Me.btn_DB_export_test.Name = "btn_DB_export_test"
        Me.btn_DB_export_test.Size = New System.Drawing.Size(180, 27)
        Me.btn_DB_export_test.TabIndex = 36
        Me.btn_DB_export_test.Text = "DWG to DB Structure"
        Me.btn_DB_export_test.UseVisualStyleBackColor = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'UC_RKVDoxConn
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "UC_RKVDoxConn"
        Me.Size = New System.Drawing.Size(631, 666)
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgChanges, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents dgChanges As DataGridView
    Friend WithEvents btn_DB_export_test As Button
    Friend WithEvents cmd_LoadChanges As Button
    Friend WithEvents ELEMENT_NAME As DataGridViewTextBoxColumn
    Friend WithEvents VALUE_STRING As DataGridViewTextBoxColumn
    Friend WithEvents NEW_VALUE_STRING As DataGridViewTextBoxColumn
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
End Class
