Namespace RKV.RKVBase
    ''' <summary>
    ''' Settings the RKV import, check, plot and export code reads. This base keeps the values in
    ''' memory only; RKV.RKVCurrentSettings overrides the members and stores them in My.Settings.
    ''' The members have no initial values: an initializer would run through the override's setter
    ''' and overwrite the stored setting.
    ''' </summary>
    Public Class RKVSettings

        Private Shared pSharedInstance As RKVSettings = Nothing

        ''' <summary>
        ''' The one in-memory instance of this base type, created on first use.
        ''' </summary>
        Public Shared Function getSharedInstance() As RKVSettings
            If pSharedInstance Is Nothing Then pSharedInstance = New RKVSettings
            Return pSharedInstance
        End Function

        ''' <summary>
        ''' Set by the import for the current run (write the geometry table or not); not stored.
        ''' </summary>
        Public Property RKVConfig_WriteGeometrytable As Boolean

        Public Overridable Property RKVConfig_AngleBase As Double
        Public Overridable Property RKVConfig_AngleDirAsAcad As Boolean
        Public Overridable Property RKVConfig_AngleUnits As Integer
        Public Overridable Property RKVConfig_AutoRegen As Boolean
        Public Overridable Property RKVConfig_AutoSave As Boolean
        Public Overridable Property RKVConfig_CheckLastPathTolerance As Integer
        Public Overridable Property RKVConfig_CheckLastPathToleranceIgnoreGewerke As String
        Public Overridable Property RKVConfig_Schema As String
        Public Overridable Property RKVConfig_LastSelected As String
        Public Overridable Property RKVConfig_MdbFullFileName As String
        Public Overridable Property RKVConfig_Xref2RkvView As Boolean
        Public Overridable Property RKVConfig_Xref2DB As Boolean
        Public Overridable Property RKVConfig_CheckDwgNames As Boolean
        Public Overridable Property RKVErrObjLayer_Area As String
        Public Overridable Property RKVErrObjLayer_Label As String
        Public Overridable Property RKVErrObjLayerColor_Area As Short
        Public Overridable Property RKVErrObjLayerColor_Label As Short
        Public Overridable Property RKVImport_Hatch2OutlineSegDist As Double
        Public Overridable Property RKVImport_RayNumberOfPasses As Integer
        Public Overridable Property RKVImport_RayNumberOfAllowedFails As Integer
        Public Overridable Property RKVImport_SaveXrefs As Boolean
        Public Overridable Property RKVImport_SaveToDB As Boolean
        Public Overridable Property RKVImport_ShowErrors As Boolean
        Public Overridable Property RKVImport_ShowErrorsExtended As Boolean
        Public Overridable Property RKVImport_SaveToRKVView As Boolean
        Public Overridable Property RKVImportMultiplePath As String
        Public Overridable Property RKVMain_PanMinimized_AddFunc As Boolean
        Public Overridable Property RKVMain_PanMinimized_Config As Boolean
        Public Overridable Property RKVMain_PanMinimized_Plot As Boolean
        Public Overridable Property RKVImport_Tolerance As Double
        Public Overridable Property RKVPlotFunctions_ZoomFactor As Double
        Public Overridable Property RKVPlotFunctions_LayoutName As String
        Public Overridable Property RKVPlotFunctions_FileExtension As String
        Public Overridable Property RKVPlotFunctions_MarkerBlockName As String
        Public Overridable Property RKVPlotFunctions_MarkerLayerName As String
        Public Overridable Property RKVPlotFunctions_MarkerCreate As Boolean
        Public Overridable Property RKVPlotFunctions_MarkerScale As Double
        Public Overridable Property RKVPlotFunctions_ZoomScaleTypeSelIndex As Integer
        Public Overridable Property RKVPlotFunctions_ZoomToSelIndex As Integer
        Public Overridable Property RKVAddFunc_RoomAreaDiffPercent As Double

    End Class
End Namespace
