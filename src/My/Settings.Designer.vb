Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.11.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(sender As Global.System.Object, e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property TORTERIOAcadAppsPath() As String
            Get
                Return CType(Me("TORTERIOAcadAppsPath"),String)
            End Get
            Set
                Me("TORTERIOAcadAppsPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("<TORTERIOAcadAppsPath>Ver\ConfigDb\RKV_local.sqldef")>  _
        Public Property RKVConfig_MdbFullFileName() As String
            Get
                Return CType(Me("RKVConfig_MdbFullFileName"),String)
            End Get
            Set
                Me("RKVConfig_MdbFullFileName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVConfig_LastSelected() As String
            Get
                Return CType(Me("RKVConfig_LastSelected"),String)
            End Get
            Set
                Me("RKVConfig_LastSelected") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVImportMultiplePath() As String
            Get
                Return CType(Me("RKVImportMultiplePath"),String)
            End Get
            Set
                Me("RKVImportMultiplePath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVMain_PanMinimized_Config() As Boolean
            Get
                Return CType(Me("RKVMain_PanMinimized_Config"),Boolean)
            End Get
            Set
                Me("RKVMain_PanMinimized_Config") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVMain_PanMinimized_Plot() As Boolean
            Get
                Return CType(Me("RKVMain_PanMinimized_Plot"),Boolean)
            End Get
            Set
                Me("RKVMain_PanMinimized_Plot") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVMain_PanMinimized_AddFunc() As Boolean
            Get
                Return CType(Me("RKVMain_PanMinimized_AddFunc"),Boolean)
            End Get
            Set
                Me("RKVMain_PanMinimized_AddFunc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVConfig_AutoSave() As Boolean
            Get
                Return CType(Me("RKVConfig_AutoSave"),Boolean)
            End Get
            Set
                Me("RKVConfig_AutoSave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVConfig_AutoRegen() As Boolean
            Get
                Return CType(Me("RKVConfig_AutoRegen"),Boolean)
            End Get
            Set
                Me("RKVConfig_AutoRegen") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RKVConfig_AngleUnits() As Integer
            Get
                Return CType(Me("RKVConfig_AngleUnits"),Integer)
            End Get
            Set
                Me("RKVConfig_AngleUnits") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RKVConfig_AngleBase() As Double
            Get
                Return CType(Me("RKVConfig_AngleBase"),Double)
            End Get
            Set
                Me("RKVConfig_AngleBase") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RKVConfig_AngleDirAsAcad() As Boolean
            Get
                Return CType(Me("RKVConfig_AngleDirAsAcad"),Boolean)
            End Get
            Set
                Me("RKVConfig_AngleDirAsAcad") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("RKV_ERROR_ID")>  _
        Public Property RKVErrObjLayer_Area() As String
            Get
                Return CType(Me("RKVErrObjLayer_Area"),String)
            End Get
            Set
                Me("RKVErrObjLayer_Area") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("RKV_ERROR_IDLABEL")>  _
        Public Property RKVErrObjLayer_Label() As String
            Get
                Return CType(Me("RKVErrObjLayer_Label"),String)
            End Get
            Set
                Me("RKVErrObjLayer_Label") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RKVImport_SaveToDB() As Boolean
            Get
                Return CType(Me("RKVImport_SaveToDB"),Boolean)
            End Get
            Set
                Me("RKVImport_SaveToDB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.05")>  _
        Public Property RKVImport_Hatch2OutlineSegDist() As Double
            Get
                Return CType(Me("RKVImport_Hatch2OutlineSegDist"),Double)
            End Get
            Set
                Me("RKVImport_Hatch2OutlineSegDist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property RKVErrObjLayerColor_Label() As Short
            Get
                Return CType(Me("RKVErrObjLayerColor_Label"),Short)
            End Get
            Set
                Me("RKVErrObjLayerColor_Label") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property RKVErrObjLayerColor_Area() As Short
            Get
                Return CType(Me("RKVErrObjLayerColor_Area"),Short)
            End Get
            Set
                Me("RKVErrObjLayerColor_Area") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.0001")>  _
        Public Property RKVImport_Tolerance() As Double
            Get
                Return CType(Me("RKVImport_Tolerance"),Double)
            End Get
            Set
                Me("RKVImport_Tolerance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RKVImport_SaveToRKVView() As Boolean
            Get
                Return CType(Me("RKVImport_SaveToRKVView"),Boolean)
            End Get
            Set
                Me("RKVImport_SaveToRKVView") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVPlotFunctions_LayoutName() As String
            Get
                Return CType(Me("RKVPlotFunctions_LayoutName"),String)
            End Get
            Set
                Me("RKVPlotFunctions_LayoutName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.8")>  _
        Public Property RKVPlotFunctions_ZoomFactor() As Double
            Get
                Return CType(Me("RKVPlotFunctions_ZoomFactor"),Double)
            End Get
            Set
                Me("RKVPlotFunctions_ZoomFactor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute(".plt")>  _
        Public Property RKVPlotFunctions_FileExtension() As String
            Get
                Return CType(Me("RKVPlotFunctions_FileExtension"),String)
            End Get
            Set
                Me("RKVPlotFunctions_FileExtension") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVPlotFunctions_MarkerBlockName() As String
            Get
                Return CType(Me("RKVPlotFunctions_MarkerBlockName"),String)
            End Get
            Set
                Me("RKVPlotFunctions_MarkerBlockName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVPlotFunctions_MarkerLayerName() As String
            Get
                Return CType(Me("RKVPlotFunctions_MarkerLayerName"),String)
            End Get
            Set
                Me("RKVPlotFunctions_MarkerLayerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property RKVPlotFunctions_MarkerScale() As Double
            Get
                Return CType(Me("RKVPlotFunctions_MarkerScale"),Double)
            End Get
            Set
                Me("RKVPlotFunctions_MarkerScale") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVPlotFunctions_MarkerCreate() As Boolean
            Get
                Return CType(Me("RKVPlotFunctions_MarkerCreate"),Boolean)
            End Get
            Set
                Me("RKVPlotFunctions_MarkerCreate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RKVPlotFunctions_ZoomScaleTypeSelIndex() As Integer
            Get
                Return CType(Me("RKVPlotFunctions_ZoomScaleTypeSelIndex"),Integer)
            End Get
            Set
                Me("RKVPlotFunctions_ZoomScaleTypeSelIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RKVPlotFunctions_ZoomToSelIndex() As Integer
            Get
                Return CType(Me("RKVPlotFunctions_ZoomToSelIndex"),Integer)
            End Get
            Set
                Me("RKVPlotFunctions_ZoomToSelIndex") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RKVImport_ShowErrors() As Boolean
            Get
                Return CType(Me("RKVImport_ShowErrors"),Boolean)
            End Get
            Set
                Me("RKVImport_ShowErrors") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RKVImport_ShowErrorsExtended() As Boolean
            Get
                Return CType(Me("RKVImport_ShowErrorsExtended"),Boolean)
            End Get
            Set
                Me("RKVImport_ShowErrorsExtended") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property RKVAddFunc_RoomAreaDiffPercent() As Double
            Get
                Return CType(Me("RKVAddFunc_RoomAreaDiffPercent"),Double)
            End Get
            Set
                Me("RKVAddFunc_RoomAreaDiffPercent") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("9")>  _
        Public Property RKVImport_RayNumberOfPasses() As Integer
            Get
                Return CType(Me("RKVImport_RayNumberOfPasses"),Integer)
            End Get
            Set
                Me("RKVImport_RayNumberOfPasses") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property RKVImport_RayNumberOfFails() As Integer
            Get
                Return CType(Me("RKVImport_RayNumberOfFails"),Integer)
            End Get
            Set
                Me("RKVImport_RayNumberOfFails") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVPlotFunctions_CopyLayout() As Boolean
            Get
                Return CType(Me("RKVPlotFunctions_CopyLayout"),Boolean)
            End Get
            Set
                Me("RKVPlotFunctions_CopyLayout") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVImport_TreeMarks() As String
            Get
                Return CType(Me("RKVImport_TreeMarks"),String)
            End Get
            Set
                Me("RKVImport_TreeMarks") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVImport_MultiimpPath() As String
            Get
                Return CType(Me("RKVImport_MultiimpPath"),String)
            End Get
            Set
                Me("RKVImport_MultiimpPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVImExport_LastCfgName() As String
            Get
                Return CType(Me("RKVImExport_LastCfgName"),String)
            End Get
            Set
                Me("RKVImExport_LastCfgName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("20141015")>  _
        Public Property RKVReg_ToDate() As String
            Get
                Return CType(Me("RKVReg_ToDate"),String)
            End Get
            Set
                Me("RKVReg_ToDate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property RKVConfig_CheckLastPathTolerance() As Integer
            Get
                Return CType(Me("RKVConfig_CheckLastPathTolerance"),Integer)
            End Get
            Set
                Me("RKVConfig_CheckLastPathTolerance") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVConfImport_CheckLastPathToleranceIgnoreGewerke() As String
            Get
                Return CType(Me("RKVConfImport_CheckLastPathToleranceIgnoreGewerke"),String)
            End Get
            Set
                Me("RKVConfImport_CheckLastPathToleranceIgnoreGewerke") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DBO")>  _
        Public Property RKVConfig_Schema() As String
            Get
                Return CType(Me("RKVConfig_Schema"),String)
            End Get
            Set
                Me("RKVConfig_Schema") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVConfig_Xref2RkvView() As Boolean
            Get
                Return CType(Me("RKVConfig_Xref2RkvView"),Boolean)
            End Get
            Set
                Me("RKVConfig_Xref2RkvView") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVConfig_Xref2DB() As Boolean
            Get
                Return CType(Me("RKVConfig_Xref2DB"),Boolean)
            End Get
            Set
                Me("RKVConfig_Xref2DB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("RKVHatch")>  _
        Public Property RKVSuccessHatchLayer() As String
            Get
                Return CType(Me("RKVSuccessHatchLayer"),String)
            End Get
            Set
                Me("RKVSuccessHatchLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVImport_ShowSuccessHatch() As Boolean
            Get
                Return CType(Me("RKVImport_ShowSuccessHatch"),Boolean)
            End Get
            Set
                Me("RKVImport_ShowSuccessHatch") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RKVConfig_CheckDWGNames() As Boolean
            Get
                Return CType(Me("RKVConfig_CheckDWGNames"),Boolean)
            End Get
            Set
                Me("RKVConfig_CheckDWGNames") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVImport_IgnoreXRefError() As Boolean
            Get
                Return CType(Me("RKVImport_IgnoreXRefError"),Boolean)
            End Get
            Set
                Me("RKVImport_IgnoreXRefError") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVExport_CloudUrl() As String
            Get
                Return CType(Me("RKVExport_CloudUrl"),String)
            End Get
            Set
                Me("RKVExport_CloudUrl") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVExport_CloudUser() As String
            Get
                Return CType(Me("RKVExport_CloudUser"),String)
            End Get
            Set
                Me("RKVExport_CloudUser") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property RKVExport_CloudPassword() As String
            Get
                Return CType(Me("RKVExport_CloudPassword"),String)
            End Get
            Set
                Me("RKVExport_CloudPassword") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVConfig_UseEnt2Geom() As Boolean
            Get
                Return CType(Me("RKVConfig_UseEnt2Geom"),Boolean)
            End Get
            Set
                Me("RKVConfig_UseEnt2Geom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property RKVImport_SaveXrefs() As Boolean
            Get
                Return CType(Me("RKVImport_SaveXrefs"),Boolean)
            End Get
            Set
                Me("RKVImport_SaveXrefs") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("..\..\SYMBOLS\CBOX\CboxMarker\TORTERIO_NORM_AUSWERTUNG.dwg")>  _
        Public Property RKVErrMarkBlk_Name() As String
            Get
                Return CType(Me("RKVErrMarkBlk_Name"),String)
            End Get
            Set
                Me("RKVErrMarkBlk_Name") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TORTERIO_NORM_ANMERKUNG")>  _
        Public Property RKVErrMarkBlkLayer() As String
            Get
                Return CType(Me("RKVErrMarkBlkLayer"),String)
            End Get
            Set
                Me("RKVErrMarkBlkLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("de-AT")>  _
        Public Property RKVConfig_Lang() As String
            Get
                Return CType(Me("RKVConfig_Lang"),String)
            End Get
            Set
                Me("RKVConfig_Lang") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As MySettings
            Get
                Return MySettings.Default
            End Get
        End Property
    End Module
End Namespace
