Partial Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents PAN_RKVMain_Import As System.Windows.Forms.Panel
    Friend WithEvents L_RKVMain_Import As System.Windows.Forms.Label
    Friend WithEvents PAN_Dist01 As System.Windows.Forms.Panel
    Friend WithEvents PAN_DistTop As System.Windows.Forms.Panel
    Friend WithEvents CHKMinMax_RKVMain_Import As System.Windows.Forms.CheckBox
    Friend WithEvents PAN_Dist02 As System.Windows.Forms.Panel
    Friend WithEvents PAN_Dist00 As System.Windows.Forms.Panel
    Friend WithEvents lblConfigDB As System.Windows.Forms.Label
    Friend WithEvents LCOMB_RKVConfig_Selected As System.Windows.Forms.Panel
    Friend WithEvents lblConfig As System.Windows.Forms.Label
    Friend WithEvents CMD_DWGProperties_TemplateReimport As System.Windows.Forms.Button
    Friend WithEvents TTMain As System.Windows.Forms.ToolTip
    Friend WithEvents PAN_RKVImportB As System.Windows.Forms.Panel
    Friend WithEvents TXT_RKVImport_ImportMultiplePath As System.Windows.Forms.TextBox
    Friend WithEvents CMD_RKVImport_ImportMultiplePathSelect As System.Windows.Forms.Button
    Friend WithEvents CMD_RKVImport_EraseIdErrorObjects As System.Windows.Forms.Button
    Friend WithEvents CMD_RKVImport_ShowIdError As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PAN_RKVImportA As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents LCOMB_PlotFunctions_Layout As System.Windows.Forms.Panel
    Friend WithEvents COMB_PlotFunctions_Layout As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TXT_PlotFunctions_ZoomXP As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents LCOMB_PlotFunctions_ZoomScaleType As Panel
    Friend WithEvents COMB_PlotFunctions_ZoomScaleType As ComboBox
    Friend WithEvents Label6 As Label
    Friend WithEvents TXT_PlotFunctions_FileExtension As TextBox
    Friend WithEvents LCOMB_PlotFunctions_DestType As Panel
    Friend WithEvents COMB_PlotFunctions_DestType As ComboBox
End Class
