<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC_RKVProperties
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
        Me.PAN_DistTop = New System.Windows.Forms.Panel()
        Me.PAN_ConfigGroup = New System.Windows.Forms.Panel()
        Me.LCOMB_ConfigGroup = New System.Windows.Forms.Panel()
        Me.COMB_ConfigGroup = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.L_RKVProperties_ConfigGroup = New System.Windows.Forms.Label()
        Me.PAN_Dist00 = New System.Windows.Forms.Panel()
        Me.PAN_RKVProperties_Detail = New System.Windows.Forms.Panel()
        Me.PG_RKVProperties_Detail = New System.Windows.Forms.PropertyGrid()
        Me.PAN_ConfigGroup.SuspendLayout()
        Me.LCOMB_ConfigGroup.SuspendLayout()
        Me.PAN_RKVProperties_Detail.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_DistTop
        '
        Me.PAN_DistTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_DistTop.Location = New System.Drawing.Point(0, 0)
        Me.PAN_DistTop.Name = "PAN_DistTop"
        Me.PAN_DistTop.Size = New System.Drawing.Size(434, 6)
        Me.PAN_DistTop.TabIndex = 19
        '
        'PAN_ConfigGroup
        '
        Me.PAN_ConfigGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_ConfigGroup.Controls.Add(Me.LCOMB_ConfigGroup)
        Me.PAN_ConfigGroup.Controls.Add(Me.Label1)
        Me.PAN_ConfigGroup.Controls.Add(Me.L_RKVProperties_ConfigGroup)
        Me.PAN_ConfigGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_ConfigGroup.Location = New System.Drawing.Point(0, 6)
        Me.PAN_ConfigGroup.Name = "PAN_ConfigGroup"
        Me.PAN_ConfigGroup.Size = New System.Drawing.Size(434, 43)
        Me.PAN_ConfigGroup.TabIndex = 20
        '
        'LCOMB_ConfigGroup
        '
        Me.LCOMB_ConfigGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LCOMB_ConfigGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LCOMB_ConfigGroup.Controls.Add(Me.COMB_ConfigGroup)
        Me.LCOMB_ConfigGroup.Location = New System.Drawing.Point(109, 20)
        Me.LCOMB_ConfigGroup.Margin = New System.Windows.Forms.Padding(1)
        Me.LCOMB_ConfigGroup.Name = "LCOMB_ConfigGroup"
        Me.LCOMB_ConfigGroup.Size = New System.Drawing.Size(322, 20)
        Me.LCOMB_ConfigGroup.TabIndex = 7
        '
        'COMB_ConfigGroup
        '
        Me.COMB_ConfigGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.COMB_ConfigGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.COMB_ConfigGroup.FormattingEnabled = True
        Me.COMB_ConfigGroup.IntegralHeight = False
        Me.COMB_ConfigGroup.ItemHeight = 13
        Me.COMB_ConfigGroup.Location = New System.Drawing.Point(0, 0)
        Me.COMB_ConfigGroup.Margin = New System.Windows.Forms.Padding(0, 3, 3, 3)
        Me.COMB_ConfigGroup.Name = "COMB_ConfigGroup"
        Me.COMB_ConfigGroup.Size = New System.Drawing.Size(320, 21)
        Me.COMB_ConfigGroup.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(1, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(188, 20)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Eigenschaftsgruppe:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'L_RKVProperties_ConfigGroup
        '
        Me.L_RKVProperties_ConfigGroup.BackColor = System.Drawing.SystemColors.ControlDark
        Me.L_RKVProperties_ConfigGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.L_RKVProperties_ConfigGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.L_RKVProperties_ConfigGroup.ForeColor = System.Drawing.SystemColors.InactiveBorder
        Me.L_RKVProperties_ConfigGroup.Location = New System.Drawing.Point(0, 0)
        Me.L_RKVProperties_ConfigGroup.Margin = New System.Windows.Forms.Padding(0)
        Me.L_RKVProperties_ConfigGroup.Name = "L_RKVProperties_ConfigGroup"
        Me.L_RKVProperties_ConfigGroup.Size = New System.Drawing.Size(432, 18)
        Me.L_RKVProperties_ConfigGroup.TabIndex = 2
        Me.L_RKVProperties_ConfigGroup.Text = "RKV-Programmeinstellungen"
        '
        'PAN_Dist00
        '
        Me.PAN_Dist00.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Dist00.Location = New System.Drawing.Point(0, 49)
        Me.PAN_Dist00.Name = "PAN_Dist00"
        Me.PAN_Dist00.Size = New System.Drawing.Size(434, 4)
        Me.PAN_Dist00.TabIndex = 24
        '
        'PAN_RKVProperties_Detail
        '
        Me.PAN_RKVProperties_Detail.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_RKVProperties_Detail.Controls.Add(Me.PG_RKVProperties_Detail)
        Me.PAN_RKVProperties_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_RKVProperties_Detail.Location = New System.Drawing.Point(0, 53)
        Me.PAN_RKVProperties_Detail.Name = "PAN_RKVProperties_Detail"
        Me.PAN_RKVProperties_Detail.Size = New System.Drawing.Size(434, 519)
        Me.PAN_RKVProperties_Detail.TabIndex = 25
        '
        'PG_RKVProperties_Detail
        '
        Me.PG_RKVProperties_Detail.CommandsBackColor = System.Drawing.SystemColors.Control
        Me.PG_RKVProperties_Detail.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PG_RKVProperties_Detail.LineColor = System.Drawing.SystemColors.ControlDark
        Me.PG_RKVProperties_Detail.Location = New System.Drawing.Point(0, 0)
        Me.PG_RKVProperties_Detail.Name = "PG_RKVProperties_Detail"
        Me.PG_RKVProperties_Detail.Size = New System.Drawing.Size(432, 517)
        Me.PG_RKVProperties_Detail.TabIndex = 0
        Me.PG_RKVProperties_Detail.ToolbarVisible = False
        '
        'UC_RKVProperties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PAN_RKVProperties_Detail)
        Me.Controls.Add(Me.PAN_Dist00)
        Me.Controls.Add(Me.PAN_ConfigGroup)
        Me.Controls.Add(Me.PAN_DistTop)
        Me.Name = "UC_RKVProperties"
        Me.Size = New System.Drawing.Size(434, 572)
        Me.PAN_ConfigGroup.ResumeLayout(False)
        Me.LCOMB_ConfigGroup.ResumeLayout(False)
        Me.PAN_RKVProperties_Detail.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PAN_DistTop As System.Windows.Forms.Panel
    Friend WithEvents PAN_ConfigGroup As System.Windows.Forms.Panel
    Friend WithEvents L_RKVProperties_ConfigGroup As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LCOMB_ConfigGroup As System.Windows.Forms.Panel
    Friend WithEvents COMB_ConfigGroup As System.Windows.Forms.ComboBox
    Friend WithEvents PAN_Dist00 As System.Windows.Forms.Panel
    Friend WithEvents PAN_RKVProperties_Detail As System.Windows.Forms.Panel
    Friend WithEvents PG_RKVProperties_Detail As System.Windows.Forms.PropertyGrid
End Class
