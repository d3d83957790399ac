Namespace RKV
    ''' <summary>
    ''' Adapter that maps the base settings type onto the application's user settings. Every
    ''' property except RKVConfig_WriteGeometrytable reads and writes My.Settings, so all instances
    ''' see the same values. Only RKVImport_SaveToRKVView saves at once. The other setters change
    ''' the in-memory settings until My.Settings is saved.
    ''' </summary>
    Public Class RKVCurrentSettings
        Inherits RKVBase.RKVSettings

        ''' <summary>
        ''' Shadows hides the base member instead of overriding it. A call made through
        ''' RKVBase.RKVSettings binds to the base version at compile time. Each call here returns a
        ''' new instance, but the instances share state through My.Settings.
        ''' </summary>
        Public Shared Shadows Function getSharedInstance() As RKVBase.RKVSettings
            Return New RKVCurrentSettings
        End Function

        ''' <summary>
        ''' Auto-property with no My.Settings backing. Its value lives only on this instance and is
        ''' not persisted, and each new instance from getSharedInstance starts at False.
        ''' </summary>
        Public Property RKVConfig_WriteGeometrytable As Boolean

        Public Overrides Property RKVConfig_AngleBase As Double
            Get
                Return My.Settings.RKVConfig_AngleBase
            End Get
            Set(value As Double)
                My.Settings.RKVConfig_AngleBase = value
            End Set
        End Property

        Public Overrides Property RKVConfig_AngleDirAsAcad As Boolean
            Get
                Return My.Settings.RKVConfig_AngleDirAsAcad
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_AngleDirAsAcad = value
            End Set
        End Property

        Public Overrides Property RKVConfig_AngleUnits As Integer
            Get
                Return My.Settings.RKVConfig_AngleUnits
            End Get
            Set(value As Integer)
                My.Settings.RKVConfig_AngleUnits = value
            End Set
        End Property

        Public Overrides Property RKVConfig_AutoRegen As Boolean
            Get
                Return My.Settings.RKVConfig_AutoRegen
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_AutoRegen = value
            End Set
        End Property

        Public Overrides Property RKVConfig_AutoSave As Boolean
            Get
                Return My.Settings.RKVConfig_AutoSave
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_AutoSave = value
            End Set
        End Property

        Public Overrides Property RKVConfig_CheckLastPathTolerance As Integer
            Get
                Return My.Settings.RKVConfig_CheckLastPathTolerance
            End Get
            Set(value As Integer)
                My.Settings.RKVConfig_CheckLastPathTolerance = value
            End Set
        End Property

        ''' <summary>
        ''' The backing key uses the prefix RKVConfImport_, not RKVConfig_. This property is not
        ''' Overrides, so it is only reachable through this type.
        ''' </summary>
        Public Overrides Property RKVConfig_CheckLastPathToleranceIgnoreGewerke As String
            Get
                Return My.Settings.RKVConfImport_CheckLastPathToleranceIgnoreGewerke
            End Get
            Set(value As String)
                My.Settings.RKVConfImport_CheckLastPathToleranceIgnoreGewerke = value
            End Set
        End Property


        Public Overrides Property RKVConfig_Schema As String
            Get
                Return My.Settings.RKVConfig_Schema
            End Get
            Set(value As String)
                My.Settings.RKVConfig_Schema = value
                ' The schema is also pushed into the shared RKVConfigDb property, so the database
                ' side uses the same value as the stored setting.
                RKV.RKVConfigDb.RKVConfig_Schema = value
            End Set
        End Property

        Public Overrides Property RKVConfig_LastSelected As String
            Get
                Return My.Settings.RKVConfig_LastSelected
            End Get
            Set(value As String)
                My.Settings.RKVConfig_LastSelected = value
            End Set
        End Property

        Public Overrides Property RKVConfig_MdbFullFileName As String
            Get
                Return My.Settings.RKVConfig_MdbFullFileName
            End Get
            Set(value As String)
                My.Settings.RKVConfig_MdbFullFileName = value
            End Set
        End Property

        Public Overrides Property RKVConfig_Xref2RkvView As Boolean
            Get
                Return My.Settings.RKVConfig_Xref2RkvView
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_Xref2RkvView = value
            End Set
        End Property

        Public Overrides Property RKVConfig_Xref2DB As Boolean
            Get
                Return My.Settings.RKVConfig_Xref2DB
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_Xref2DB = value
            End Set
        End Property

        Public Overrides Property RKVConfig_CheckDwgNames As Boolean
            Get
                Return My.Settings.RKVConfig_CheckDWGNames
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_CheckDWGNames = value
            End Set
        End Property

        Public Overrides Property RKVErrObjLayer_Area As String
            Get
                Return My.Settings.RKVErrObjLayer_Area
            End Get
            Set(value As String)
                ' The value must not be Nothing, because Trim would throw. A whitespace-only name
                ' shows a message and leaves the stored layer unchanged. Accepted names are stored
                ' trimmed, so "  Err " becomes "Err".
                If value.Trim.Length > 0 Then
                    My.Settings.RKVErrObjLayer_Area = value.Trim
                Else
                    MsgBox("Layername muß zumindest 1 Zeichen lang sein")
                    value = My.Settings.RKVErrObjLayer_Area
                End If
            End Set
        End Property

        Public Overrides Property RKVErrObjLayer_Label As String
            Get
                Return My.Settings.RKVErrObjLayer_Label
            End Get
            Set(value As String)
                ' Same rule as the area error layer: at least one non-blank character, stored
                ' trimmed, value must not be Nothing.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVErrObjLayer_Label = value.Trim
                Else
                    MsgBox("Layername muß zumindest 1 Zeichen lang sein")
                    value = My.Settings.RKVErrObjLayer_Label
                End If
            End Set
        End Property

        Public Overrides Property RKVErrObjLayerColor_Area As Short
            Get
                Return My.Settings.RKVErrObjLayerColor_Area
            End Get
            Set(value As Short)
                My.Settings.RKVErrObjLayerColor_Area = value
            End Set
        End Property

        Public Overrides Property RKVErrObjLayerColor_Label As Short
            Get
                Return My.Settings.RKVErrObjLayerColor_Label
            End Get
            Set(value As Short)
                My.Settings.RKVErrObjLayerColor_Label = value
            End Set
        End Property

        Public Overrides Property RKVImport_Hatch2OutlineSegDist As Double
            Get
                Return My.Settings.RKVImport_Hatch2OutlineSegDist
            End Get
            Set(value As Double)
                ' Zero and negative distances are rejected with a message. NaN fails the
                ' comparison too, so it is rejected.
                If value > 0.0 Then
                    My.Settings.RKVImport_Hatch2OutlineSegDist = value
                Else
                    MsgBox("Wert muß > 0.0 sein")
                    value = My.Settings.RKVImport_Hatch2OutlineSegDist
                End If
            End Set
        End Property

        Public Overrides Property RKVImport_RayNumberOfPasses As Integer
            Get
                Return My.Settings.RKVImport_RayNumberOfPasses
            End Get
            Set(value As Integer)
                ' The smallest accepted pass count is 1. Zero or less shows a message and keeps
                ' the stored count.
                If value > 0 Then
                    My.Settings.RKVImport_RayNumberOfPasses = value
                Else
                    MsgBox("Wert muß > 0 sein")
                    value = My.Settings.RKVImport_RayNumberOfPasses
                End If
            End Set
        End Property

        Public Overrides Property RKVImport_RayNumberOfAllowedFails As Integer
            Get
                ' The backing key is RKVImport_RayNumberOfFails, which differs from the property
                ' name. As with the pass count, the minimum is 1.
                Return My.Settings.RKVImport_RayNumberOfFails
            End Get
            Set(value As Integer)
                If value > 0 Then
                    My.Settings.RKVImport_RayNumberOfFails = value
                Else
                    MsgBox("Wert muß > 0 sein")
                    value = My.Settings.RKVImport_RayNumberOfFails
                End If
            End Set
        End Property

        ''' <summary>
        ''' Not Overrides, and backed by the singular key RKVImport_IgnoreXRefError.
        ''' </summary>
        Public Property RKVImport_IgnoreXRefErrors As Boolean
            Get
                Return My.Settings.RKVImport_IgnoreXRefError
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_IgnoreXRefError = value
            End Set
        End Property

        Public Overrides Property RKVImport_SaveXrefs As Boolean
            Get
                Return My.Settings.RKVImport_SaveXrefs
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_SaveXrefs = value
            End Set
        End Property

        Public Overrides Property RKVImport_SaveToDB As Boolean
            Get
                Return My.Settings.RKVImport_SaveToDB
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_SaveToDB = value
            End Set
        End Property

        Public Overrides Property RKVImport_ShowErrors As Boolean
            Get
                Return My.Settings.RKVImport_ShowErrors
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_ShowErrors = value
            End Set
        End Property

        Public Overrides Property RKVImport_ShowErrorsExtended As Boolean
            Get
                Return My.Settings.RKVImport_ShowErrorsExtended
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_ShowErrorsExtended = value
            End Set
        End Property

        Public Overrides Property RKVImport_SaveToRKVView As Boolean
            Get
                Return My.Settings.RKVImport_SaveToRKVView
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_SaveToRKVView = value
                ' Save writes every pending user setting, not only this one, so earlier unsaved
                ' changes are persisted here as well.
                My.Settings.Save()
            End Set
        End Property


        Public Overrides Property RKVImportMultiplePath As String
            Get
                Return My.Settings.RKVImportMultiplePath
            End Get
            Set(value As String)
                My.Settings.RKVImportMultiplePath = value
            End Set
        End Property


        Public Overrides Property RKVMain_PanMinimized_AddFunc As Boolean
            Get
                Return My.Settings.RKVMain_PanMinimized_AddFunc
            End Get
            Set(value As Boolean)
                My.Settings.RKVMain_PanMinimized_AddFunc = value
            End Set
        End Property

        Public Overrides Property RKVMain_PanMinimized_Config As Boolean
            Get
                Return My.Settings.RKVMain_PanMinimized_Config
            End Get
            Set(value As Boolean)
                My.Settings.RKVMain_PanMinimized_Config = value
            End Set
        End Property

        Public Overrides Property RKVMain_PanMinimized_Plot As Boolean
            Get
                Return My.Settings.RKVMain_PanMinimized_Plot
            End Get
            Set(value As Boolean)
                My.Settings.RKVMain_PanMinimized_Plot = value
            End Set
        End Property

        Public Overrides Property RKVImport_Tolerance As Double
            Get
                Return My.Settings.RKVImport_Tolerance
            End Get
            Set(value As Double)
                ' Unlike the other numeric import settings, zero is allowed here. A negative value
                ' shows a message and keeps the stored tolerance.
                If value >= 0.0 Then
                    My.Settings.RKVImport_Tolerance = value
                Else
                    MsgBox("Wert muß >= 0.0 sein")
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_ZoomFactor As Double
            Get
                Return My.Settings.RKVPlotFunctions_ZoomFactor
            End Get
            Set(value As Double)
                ' Zero, negative or NaN values are ignored silently, with no message, and the old
                ' factor stays.
                If value > 0.0 Then
                    My.Settings.RKVPlotFunctions_ZoomFactor = value
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_LayoutName As String
            Get
                Return My.Settings.RKVPlotFunctions_LayoutName
            End Get
            Set(value As String)
                ' Blank or whitespace-only names are ignored silently. An accepted name is stored
                ' as given, surrounding spaces included, unlike the error layer names. The value
                ' must not be Nothing.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVPlotFunctions_LayoutName = value
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_FileExtension As String
            Get
                Return My.Settings.RKVPlotFunctions_FileExtension
            End Get
            Set(value As String)
                ' Same silent rule as the layout name. The extension is stored untrimmed.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVPlotFunctions_FileExtension = value
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_MarkerBlockName As String
            Get
                Return My.Settings.RKVPlotFunctions_MarkerBlockName
            End Get
            Set(value As String)
                ' Same silent rule. The block name is stored exactly as given.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVPlotFunctions_MarkerBlockName = value
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_MarkerLayerName As String
            Get
                Return My.Settings.RKVPlotFunctions_MarkerLayerName
            End Get
            Set(value As String)
                ' Same silent rule. This marker layer name is not trimmed, unlike the error layer
                ' names.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVPlotFunctions_MarkerLayerName = value
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_MarkerCreate As Boolean
            Get
                Return My.Settings.RKVPlotFunctions_MarkerCreate
            End Get
            Set(value As Boolean)
                My.Settings.RKVPlotFunctions_MarkerCreate = value
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_MarkerScale As Double
            Get
                Return My.Settings.RKVPlotFunctions_MarkerScale
            End Get
            Set(value As Double)
                ' Zero, negative or NaN scales are ignored silently.
                If value > 0.0 Then
                    My.Settings.RKVPlotFunctions_MarkerScale = value
                End If
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_ZoomScaleTypeSelIndex As Integer
            Get
                Return My.Settings.RKVPlotFunctions_ZoomScaleTypeSelIndex
            End Get
            Set(value As Integer)
                ' The index is stored without a range check, so the reader must cope with values
                ' outside its list.
                My.Settings.RKVPlotFunctions_ZoomScaleTypeSelIndex = value
            End Set
        End Property

        Public Overrides Property RKVPlotFunctions_ZoomToSelIndex As Integer
            Get
                Return My.Settings.RKVPlotFunctions_ZoomToSelIndex
            End Get
            Set(value As Integer)
                ' Stored without a range check, like the scale type index.
                My.Settings.RKVPlotFunctions_ZoomToSelIndex = value
            End Set
        End Property

        Public Overrides Property RKVAddFunc_RoomAreaDiffPercent As Double
            Get
                Return My.Settings.RKVAddFunc_RoomAreaDiffPercent
            End Get
            Set(value As Double)
                ' Stored without validation, so negative or NaN percentages are accepted.
                My.Settings.RKVAddFunc_RoomAreaDiffPercent = value
            End Set
        End Property

    End Class


End Namespace
