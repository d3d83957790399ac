<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_ErrOutput
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Me.PAN_ErrObjs = New System.Windows.Forms.Panel()
        Me.TREE_ErrObjs = New System.Windows.Forms.TreeView()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.PAN_ErrDetail = New System.Windows.Forms.Panel()
        Me.CHK_ZoomIncludesSelect = New System.Windows.Forms.CheckBox()
        Me.CMD_MarkError = New System.Windows.Forms.Button()
        Me.CMD_ZoomToObject = New System.Windows.Forms.Button()
        Me.PG_ErrDetailProperties = New System.Windows.Forms.PropertyGrid()
        Me.TXT_ErrDetailString = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PAN_ErrObjs.SuspendLayout()
        Me.PAN_ErrDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_ErrObjs
        '
        Me.PAN_ErrObjs.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_ErrObjs.Controls.Add(Me.TREE_ErrObjs)
        Me.PAN_ErrObjs.Dock = System.Windows.Forms.DockStyle.Left
        Me.PAN_ErrObjs.Location = New System.Drawing.Point(0, 0)
        Me.PAN_ErrObjs.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PAN_ErrObjs.Name = "PAN_ErrObjs"
        Me.PAN_ErrObjs.Size = New System.Drawing.Size(510, 560)
        Me.PAN_ErrObjs.TabIndex = 0
        '
        'TREE_ErrObjs
        '
        Me.TREE_ErrObjs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TREE_ErrObjs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TREE_ErrObjs.Location = New System.Drawing.Point(0, 0)
        Me.TREE_ErrObjs.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TREE_ErrObjs.Name = "TREE_ErrObjs"
        Me.TREE_ErrObjs.Size = New System.Drawing.Size(508, 558)
        Me.TREE_ErrObjs.TabIndex = 0
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(510, 0)
        Me.Splitter1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(6, 560)
        Me.Splitter1.TabIndex = 1
        Me.Splitter1.TabStop = False
        '
        'PAN_ErrDetail
        '
        Me.PAN_ErrDetail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_ErrDetail.Controls.Add(Me.CHK_ZoomIncludesSelect)
        Me.PAN_ErrDetail.Controls.Add(Me.CMD_MarkError)
        Me.PAN_ErrDetail.Controls.Add(Me.CMD_ZoomToObject)
        Me.PAN_ErrDetail.Controls.Add(Me.PG_ErrDetailProperties)
        Me.PAN_ErrDetail.Controls.Add(Me.TXT_ErrDetailString)
        Me.PAN_ErrDetail.Controls.Add(Me.Label1)
        Me.PAN_ErrDetail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_ErrDetail.Location = New System.Drawing.Point(516, 0)
        Me.PAN_ErrDetail.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PAN_ErrDetail.Name = "PAN_ErrDetail"
        Me.PAN_ErrDetail.Size = New System.Drawing.Size(570, 560)
        Me.PAN_ErrDetail.TabIndex = 2
        '
        'CHK_ZoomIncludesSelect
        '
        Me.CHK_ZoomIncludesSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CHK_ZoomIncludesSelect.Appearance = System.Windows.Forms.Appearance.Button
        Me.CHK_ZoomIncludesSelect.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CHK_ZoomIncludesSelect.FlatAppearance.CheckedBackColor = System.Drawing.Color.LightSteelBlue
        Me.CHK_ZoomIncludesSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CHK_ZoomIncludesSelect.Location = New System.Drawing.Point(6, 523)
        Me.CHK_ZoomIncludesSelect.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.CHK_ZoomIncludesSelect.Name = "CHK_ZoomIncludesSelect"
        Me.CHK_ZoomIncludesSelect.Size = New System.Drawing.Size(74, 32)
        Me.CHK_ZoomIncludesSelect.TabIndex = 25
        Me.CHK_ZoomIncludesSelect.Text = "GRIP"
        Me.CHK_ZoomIncludesSelect.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CHK_ZoomIncludesSelect.UseVisualStyleBackColor = True
        '
        'CMD_MarkError
        '
        Me.CMD_MarkError.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_MarkError.BackColor = System.Drawing.SystemColors.Control
        Me.CMD_MarkError.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_MarkError.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.CMD_MarkError.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_MarkError.Location = New System.Drawing.Point(382, 523)
        Me.CMD_MarkError.Margin = New System.Windows.Forms.Padding(2)
        Me.CMD_MarkError.Name = "CMD_MarkError"
        Me.CMD_MarkError.Size = New System.Drawing.Size(183, 32)
        Me.CMD_MarkError.TabIndex = 24
        Me.CMD_MarkError.Text = "Fehler markieren"
        Me.CMD_MarkError.UseVisualStyleBackColor = False
        '
        'CMD_ZoomToObject
        '
        Me.CMD_ZoomToObject.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMD_ZoomToObject.BackColor = System.Drawing.SystemColors.Control
        Me.CMD_ZoomToObject.FlatAppearance.BorderColor = System.Drawing.Color.Gray
        Me.CMD_ZoomToObject.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightSteelBlue
        Me.CMD_ZoomToObject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMD_ZoomToObject.Location = New System.Drawing.Point(86, 523)
        Me.CMD_ZoomToObject.Margin = New System.Windows.Forms.Padding(2)
        Me.CMD_ZoomToObject.Name = "CMD_ZoomToObject"
        Me.CMD_ZoomToObject.Size = New System.Drawing.Size(183, 32)
        Me.CMD_ZoomToObject.TabIndex = 24
        Me.CMD_ZoomToObject.Text = "ZOOM auf Element"
        Me.CMD_ZoomToObject.UseVisualStyleBackColor = False
        '
        'PG_ErrDetailProperties
        '
        Me.PG_ErrDetailProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PG_ErrDetailProperties.Location = New System.Drawing.Point(6, 160)
        Me.PG_ErrDetailProperties.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.PG_ErrDetailProperties.Name = "PG_ErrDetailProperties"
        Me.PG_ErrDetailProperties.Size = New System.Drawing.Size(558, 358)
        Me.PG_ErrDetailProperties.TabIndex = 21
        Me.PG_ErrDetailProperties.ToolbarVisible = False
        '
        'TXT_ErrDetailString
        '
        Me.TXT_ErrDetailString.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TXT_ErrDetailString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_ErrDetailString.Enabled = False
        Me.TXT_ErrDetailString.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.TXT_ErrDetailString.Location = New System.Drawing.Point(6, 28)
        Me.TXT_ErrDetailString.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.TXT_ErrDetailString.Multiline = True
        Me.TXT_ErrDetailString.Name = "TXT_ErrDetailString"
        Me.TXT_ErrDetailString.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_ErrDetailString.Size = New System.Drawing.Size(559, 128)
        Me.TXT_ErrDetailString.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(2, 2)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(267, 28)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "aufgetretene Fehler:"
        '
        'F_ErrOutput
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 20.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1086, 560)
        Me.Controls.Add(Me.PAN_ErrDetail)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.PAN_ErrObjs)
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.Name = "F_ErrOutput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "F_ErrOutput"
        Me.TopMost = True
        Me.PAN_ErrObjs.ResumeLayout(False)
        Me.PAN_ErrDetail.ResumeLayout(False)
        Me.PAN_ErrDetail.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PAN_ErrObjs As System.Windows.Forms.Panel
    Friend WithEvents TREE_ErrObjs As System.Windows.Forms.TreeView
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PAN_ErrDetail As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TXT_ErrDetailString As System.Windows.Forms.TextBox
    Friend WithEvents PG_ErrDetailProperties As System.Windows.Forms.PropertyGrid
    Friend WithEvents CMD_ZoomToObject As System.Windows.Forms.Button
    Friend WithEvents CHK_ZoomIncludesSelect As System.Windows.Forms.CheckBox
    Friend WithEvents CMD_MarkError As System.Windows.Forms.Button
End Class
