Partial Class UC_RKVMainUI
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Set in the constructor to the name of cmsiStart.
    ''' </summary>
    Private m_LastStartClick As String
    ''' <summary>
    ''' Until this is True, the option checkbox handlers do not write changes to the settings.
    ''' </summary>
    Dim pLoadIsFinished As Boolean = False
    Private RebuildStructureForOutPut As Boolean = False
    Private pLastDwg As String = ""
    ''' <summary>
    ''' fillTreeGewerke sets this to the trade whose subgroup is RAUM_NTTO_FLAECHE in any letter
    ''' case. If a configuration has no such trade, the previous value is kept.
    ''' </summary>
    Private pRaumNettoGewerkItem As RKV.RKVBase.RKVGewerkItem = Nothing
    ''' <summary>
    ''' Saved tick marks per configuration: the key is "CKP" plus the configuration ID, and the
    ''' value lists the ticked trade CfgIDs, each followed by ";", e.g. CKP2 → "4;9;".
    ''' </summary>
    Private pTreeCfgMarkList As Collections.Specialized.StringDictionary
    Private pRKVMainConf_PanOrigHeight As Integer = 0
    Private pRKVMainPlot_PanOrigHeight As Integer = 0
    Private pRKVMainAddFunc_PanOrigHeight As Integer = 0
    ''' <summary>
    ''' LightGray marks a node that is ticked or has a ticked node somewhere below it; White marks a
    ''' branch with nothing ticked.
    ''' </summary>
    Private pColCheckedSome As Color = Color.LightGray
    Private pColCheckedNone As Color = Color.White
    Private pCheckSetActive_Internal As Boolean = False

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
    Friend WithEvents CMD_RKVConfig_MdbSelect As System.Windows.Forms.Button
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
    Friend WithEvents CHK_PlotFunctions_MarkerCreate As System.Windows.Forms.CheckBox
    Friend WithEvents PAN_PlotFunctions_Marker As System.Windows.Forms.Panel
    Friend WithEvents TXT_PlotFunctions_MarkerBlockName As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TXT_PlotFunctions_MarkerLayerName As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TXT_PlotFunctions_MarkerScale As System.Windows.Forms.TextBox
    Friend WithEvents L_PlotFunctions_MarkerScale As System.Windows.Forms.Label
    Friend WithEvents CMD_PlotFunctions_Start As System.Windows.Forms.Button
    Friend WithEvents CMD_RKVImport_ErrorObjectsShow As System.Windows.Forms.Button
    Friend WithEvents LCOMB_PlotFunctions_ZoomTo As System.Windows.Forms.Panel
    Friend WithEvents COMB_PlotFunctions_ZoomTo As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_RKVImport_ShowErrorsExtended As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_PlotFunctions_RaumFilter As System.Windows.Forms.CheckBox
    Friend WithEvents PAN_PlotFunctions_RaumFilter As System.Windows.Forms.Panel
    Friend WithEvents TXT_PlotFunctions_RaumFilterFirst As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TXT_PlotFunctions_RaumFilterLast As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Cmd_CfgMultiImport As System.Windows.Forms.Button
    Friend WithEvents CMD_RKVCheck_START As System.Windows.Forms.Button
    Friend WithEvents CMB_RKVConfig_MdbFullFileName As ComboBox
    Friend WithEvents CHK_RKVImport_ShowSuccessHatch As CheckBox
    Friend WithEvents CMD_RKVImport_GotoLayout As Button
    Friend WithEvents CMD_HELP As Button
    Friend WithEvents cmsPruef As ContextMenuStrip
    Friend WithEvents cmsiStart As ToolStripMenuItem
    Friend WithEvents cmsiCloudStart As ToolStripMenuItem
    Friend WithEvents sbStart As Button
    Friend WithEvents PAN_RKVMain_AddFunctions As Panel
    Friend WithEvents CHKMinMax_RKVMain_AddFunctions As CheckBox
    Friend WithEvents L_RKVMain_AddFunctions As Label
    Friend WithEvents PAN_RKVMain_Plot As Panel
    Friend WithEvents CHKMinMax_RKVMain_Plot As CheckBox
    Friend WithEvents L_RKVMain_Plot As Label
    Friend WithEvents PAN_RKVMain_Config As Panel
    Friend WithEvents CHKMinMax_RKVMain_Config As CheckBox
    Friend WithEvents L_RKVMain_Config As Label
    Friend WithEvents COMB_RKVConfig_Selected As ComboBox
    Friend WithEvents CHK_RKVImport_ImportMultiple As CheckBox
    Friend WithEvents CHK_RKVImport_ShowErrors As CheckBox
    Friend WithEvents TREE_Gewerke As TreeView
    Friend WithEvents PG_GewerkImportDetails As PropertyGrid
    Friend WithEvents CHK_RKVImport_SaveToDB As CheckBox
    Friend WithEvents CMD_RKVMain_AddFunctionsStart As Button
    Friend WithEvents COMB_RKVMain_AddFunctions As ComboBox
    Friend WithEvents CHK_RKVImport_SaveToRkvView As CheckBox
End Class
