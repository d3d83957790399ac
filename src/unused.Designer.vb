<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class unused
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.PAN_RKVImportA = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.PAN_GewerkImportDetails = New System.Windows.Forms.Panel()
        Me.PG_GewerkImportDetails = New System.Windows.Forms.PropertyGrid()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.PAN_RKVImport_TreeGewerke = New System.Windows.Forms.Panel()
        Me.TREE_Gewerke = New System.Windows.Forms.TreeView()
        Me.PAN_RKVImportA.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PAN_GewerkImportDetails.SuspendLayout()
        Me.PAN_RKVImport_TreeGewerke.SuspendLayout()
        Me.SuspendLayout()
        '
        'PAN_RKVImportA
        '
        Me.PAN_RKVImportA.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PAN_RKVImportA.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PAN_RKVImportA.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_RKVImportA.Controls.Add(Me.Panel3)
        Me.PAN_RKVImportA.Controls.Add(Me.Splitter1)
        Me.PAN_RKVImportA.Controls.Add(Me.PAN_RKVImport_TreeGewerke)
        Me.PAN_RKVImportA.Location = New System.Drawing.Point(12, 12)
        Me.PAN_RKVImportA.Name = "PAN_RKVImportA"
        Me.PAN_RKVImportA.Size = New System.Drawing.Size(456, 306)
        Me.PAN_RKVImportA.TabIndex = 23
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PAN_GewerkImportDetails)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(197, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(257, 304)
        Me.Panel3.TabIndex = 19
        '
        'PAN_GewerkImportDetails
        '
        Me.PAN_GewerkImportDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PAN_GewerkImportDetails.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PAN_GewerkImportDetails.Controls.Add(Me.PG_GewerkImportDetails)
        Me.PAN_GewerkImportDetails.Location = New System.Drawing.Point(0, 3)
        Me.PAN_GewerkImportDetails.Name = "PAN_GewerkImportDetails"
        Me.PAN_GewerkImportDetails.Size = New System.Drawing.Size(256, 299)
        Me.PAN_GewerkImportDetails.TabIndex = 17
        '
        'PG_GewerkImportDetails
        '
        Me.PG_GewerkImportDetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PG_GewerkImportDetails.HelpVisible = False
        Me.PG_GewerkImportDetails.Location = New System.Drawing.Point(1, 1)
        Me.PG_GewerkImportDetails.Name = "PG_GewerkImportDetails"
        Me.PG_GewerkImportDetails.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.PG_GewerkImportDetails.Size = New System.Drawing.Size(252, 295)
        Me.PG_GewerkImportDetails.TabIndex = 16
        Me.PG_GewerkImportDetails.ToolbarVisible = False
        '
        'Splitter1
        '
        Me.Splitter1.Location = New System.Drawing.Point(193, 0)
        Me.Splitter1.MinSize = 0
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(4, 304)
        Me.Splitter1.TabIndex = 21
        Me.Splitter1.TabStop = False
        '
        'PAN_RKVImport_TreeGewerke
        '
        Me.PAN_RKVImport_TreeGewerke.Controls.Add(Me.TREE_Gewerke)
        Me.PAN_RKVImport_TreeGewerke.Dock = System.Windows.Forms.DockStyle.Left
        Me.PAN_RKVImport_TreeGewerke.Location = New System.Drawing.Point(0, 0)
        Me.PAN_RKVImport_TreeGewerke.Name = "PAN_RKVImport_TreeGewerke"
        Me.PAN_RKVImport_TreeGewerke.Size = New System.Drawing.Size(193, 304)
        Me.PAN_RKVImport_TreeGewerke.TabIndex = 18
        '
        'TREE_Gewerke
        '
        Me.TREE_Gewerke.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.TREE_Gewerke.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TREE_Gewerke.CheckBoxes = True
        Me.TREE_Gewerke.Location = New System.Drawing.Point(3, 3)
        Me.TREE_Gewerke.Name = "TREE_Gewerke"
        Me.TREE_Gewerke.Size = New System.Drawing.Size(190, 299)
        Me.TREE_Gewerke.TabIndex = 15
        '
        'unused
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(663, 622)
        Me.Controls.Add(Me.PAN_RKVImportA)
        Me.Name = "unused"
        Me.Text = "unused"
        Me.PAN_RKVImportA.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PAN_GewerkImportDetails.ResumeLayout(False)
        Me.PAN_RKVImport_TreeGewerke.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PAN_RKVImportA As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PAN_GewerkImportDetails As System.Windows.Forms.Panel
    Friend WithEvents PG_GewerkImportDetails As System.Windows.Forms.PropertyGrid
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents PAN_RKVImport_TreeGewerke As System.Windows.Forms.Panel
    Friend WithEvents TREE_Gewerke As TreeView
End Class
