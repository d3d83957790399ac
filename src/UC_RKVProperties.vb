Option Strict On
Option Explicit On
Option Infer On

Imports System.ComponentModel
Imports TORTERIO.RKV.RKV_UiMain
Imports TORTERIO.RKV

''' <summary>
''' The grid edits one of four wrapper classes at a time. Import and cloud write to My.Settings,
''' while export and markup write to shared settings objects that are saved separately.
''' </summary>
Public Class UC_RKVProperties
    ''' <summary>
    ''' Fills the group list and selects the first group once, when the control is loaded.
    ''' </summary>
    Private Sub UC_RKVProperties_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' UC_RKVProperties laden
        With COMB_ConfigGroup
            ' The items are added only here, because the designer leaves the combo box empty. If
            ' Load ran a second time, the entries would appear twice.
            .Items.Add("Import")
            .Items.Add("Export")
            .Items.Add("Markup")
            .Items.Add("Cloud")
            ' Setting the index raises SelectedValueChanged, which puts the Import wrapper into
            ' the grid before the control is first shown. Without this line the grid stays empty
            ' until the user picks a group.
            .SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    ''' Disposes the control from outside, at most once.
    ''' </summary>
    Public Sub myFinalize()
        If Not Me.IsDisposed Then
            ' The parameterless Dispose goes on to the overridden Dispose(Boolean) with disposing
            ' = True, which also releases components. The IsDisposed check skips a second call on
            ' a control that is already disposed.
            MyBase.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' wird aktiv, wenn der Benutzer ein anderes Untermenü wählt
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub COMB_ConfigGroup_SelectedValueChanged(sender As Object, e As EventArgs) Handles COMB_ConfigGroup.SelectedValueChanged
        ' The case numbers depend on the item order added in Load: 0 Import, 1 Export, 2 Markup, 3
        ' Cloud. Reordering the items means changing these cases too. With no selection (-1), no
        ' case matches and the grid keeps its current object.
        Select Case COMB_ConfigGroup.SelectedIndex
            Case 0
                ' A new wrapper is created on every switch. This is cheap because the wrappers
                ' keep no state of their own. Each getter reads the backing settings again, so the
                ' grid always shows the current stored values.
                Me.PG_RKVProperties_Detail.SelectedObject = New RkvSettings_Import()
            Case 1
                Me.PG_RKVProperties_Detail.SelectedObject = New RkvSettings_Export()
            Case 2
                Me.PG_RKVProperties_Detail.SelectedObject = New RkvSettings_Markup()
            Case 3
                Me.PG_RKVProperties_Detail.SelectedObject = New RkvSettings_Cloud()
        End Select
    End Sub

    ''' <summary>
    ''' wird aktiv, wenn der Benutzer einen Eigenschaftswert im Propertygrid ändert
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PG_RKVProperties_Detail_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PG_RKVProperties_Detail.PropertyValueChanged
        ' Every change saves the export and markup settings objects, whichever group is shown. The
        ' export and markup wrappers write into those objects and not into My.Settings, so without
        ' these calls their changes would not be stored.
        With RkvExportSettings
            .saveSettings()
        End With
        ' VB names are case-insensitive, so RKVMarkupSettings is the same RkvMarkupSettings object
        ' that the markup wrapper writes its template folder into.
        With RKVMarkupSettings
            .saveSettings()
        End With
        ' The import and cloud wrappers write only to My.Settings, so this Save stores them. It
        ' runs after the grid has called the property setter. When a setter rejects a value, the
        ' save still runs, but the old value is kept.
        My.Settings.Save()
    End Sub


    ''' <summary>
    ''' objektklasse welche für das Funktionsmenü "Im- und Export" gilt
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class RkvSettings_Import
        ''' <summary>
        ''' RKVConfig_AutoSave
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("AutoSave"),
       System.ComponentModel.Description("nach Import wird Dwg gespeichert"),
       System.ComponentModel.Category("allgemein"),
       System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfImport_AutoSave As Boolean
            Get
                ' The getters and setters pass straight through to My.Settings without caching. A
                ' change made elsewhere shows here the next time the grid reads the property.
                Return My.Settings.RKVConfig_AutoSave
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_AutoSave = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfig_AutoRegen
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("AutoRegen"),
       System.ComponentModel.Description("nach Import wird automatisch regeneriert"),
       System.ComponentModel.Category("allgemein"),
       System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfImport_AutoRegen As Boolean
            Get
                Return My.Settings.RKVConfig_AutoRegen
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_AutoRegen = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfig_AngleUnits
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Winkeleinheiten"),
        System.ComponentModel.Description("Winkeleinheiten in Radiant, Grad oder Neugrad"),
        System.ComponentModel.Category("Winkelausgabe"),
        System.ComponentModel.TypeConverter(GetType(AngleUnitConverter))>
        Public Property RKVConfImport_AngleUnits As Integer
            Get
                Return My.Settings.RKVConfig_AngleUnits
            End Get
            Set(value As Integer)
                My.Settings.RKVConfig_AngleUnits = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfig_CheckLastPathTolerance
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Aktion bei geändertem dwg Pfad"),
        System.ComponentModel.Description("Aktion bei geändertem dwg Pfad"),
        System.ComponentModel.Category("allgemein"),
        System.ComponentModel.TypeConverter(GetType(CheckLastPathTolerance))>
        Public Property RKVConfImport_CheckLastPathTolerance As Integer
            Get
                Return My.Settings.RKVConfig_CheckLastPathTolerance
            End Get
            Set(value As Integer)
                My.Settings.RKVConfig_CheckLastPathTolerance = value
            End Set
        End Property
        ''' <summary>
        ''' sind für rkv generell nicht relevant
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Elemente aus XRef nach RKV-View exportieren"),
        System.ComponentModel.Description("Elemente aus XRef nach RKV-View exportieren"),
        System.ComponentModel.Category("XRef"),
        System.ComponentModel.TypeConverter(GetType(Boolean))>
        Public Property RKVConfig_Xref2RkvView As Boolean
            Get
                Return My.Settings.RKVConfig_Xref2RkvView
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_Xref2RkvView = value
            End Set
        End Property
        <System.ComponentModel.DisplayName("Elemente aus XRef in Db exportieren"),
        System.ComponentModel.Description("Elemente aus XRef in die Datenbank exportieren"),
        System.ComponentModel.Category("XRef"),
        System.ComponentModel.TypeConverter(GetType(Boolean))>
        Public Property RKVConfig_Xref2DB As Boolean
            Get
                Return My.Settings.RKVConfig_Xref2DB
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_Xref2DB = value
            End Set
        End Property

        ''' <summary>
        ''' RKVImport_IgnoreXRefError
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Fehler in XRef ignorieren"),
        System.ComponentModel.Description("Sollen Fehler in XRefs ignoriert werden?"),
        System.ComponentModel.Category("XRef"),
        System.ComponentModel.TypeConverter(GetType(Boolean))>
        Public Property RKVImport_IgnoreXRefError As Boolean
            Get
                Return My.Settings.RKVImport_IgnoreXRefError
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_IgnoreXRefError = value
            End Set
        End Property
        ''' <summary>
        ''' RKVImport_SaveXrefs
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("XRef speichern"),
        System.ComponentModel.Description("Xref speichern"),
        System.ComponentModel.Category("XRef"),
        System.ComponentModel.TypeConverter(GetType(Boolean))>
        Public Property RKVImport_SaveXrefs As Boolean
            Get
                Return My.Settings.RKVImport_SaveXrefs
            End Get
            Set(value As Boolean)
                My.Settings.RKVImport_SaveXrefs = value
            End Set
        End Property
        ''' <summary>
        ''' RKVConfig_CheckLastPathTolerance-Exceptions
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Aktion bei geändertem dwg Pfad-Ausnahmen"),
        System.ComponentModel.Description("Aktion bei geändertem dwg Pfad-Ausnahmen(Strichpunktgetrennte Liste)"),
        System.ComponentModel.Category("allgemein")>
        Public Property RKVConfImport_CheckLastPathToleranceIgnoreGewerke As String
            Get
                Return My.Settings.RKVConfImport_CheckLastPathToleranceIgnoreGewerke
            End Get
            Set(value As String)
                ' The value is stored as one semicolon-separated string, with no splitting or
                ' checking of the entries here.
                My.Settings.RKVConfImport_CheckLastPathToleranceIgnoreGewerke = value
            End Set
        End Property

        ''' <summary>
        ''' RKV_SCHEMA
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("DB-Schema"),
        System.ComponentModel.Description("Schema in welchem die RKV Tabellen liegen(kann bei mdb ignoriert werden) )"),
        System.ComponentModel.Category("allgemein")>
        Public Property RKVConfImport_RKVSchema As String
            Get
                ' The property name differs from its setting key, RKVConfig_Schema. Renaming
                ' either one means checking both sides.
                Return My.Settings.RKVConfig_Schema
            End Get
            Set(value As String)
                My.Settings.RKVConfig_Schema = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfig_CheckDWGNames
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("DWG-Namen Prüfen"),
         System.ComponentModel.Description("Sollen dwg-Namen geprüft werden"),
         System.ComponentModel.Category("allgemein")>
        Public Property RKVConfImport_RKVCheckDwgNames As Boolean
            Get
                ' This property is stored under RKVConfig_CheckDWGNames, not under a RKVConfImport
                ' key.
                Return My.Settings.RKVConfig_CheckDWGNames
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_CheckDWGNames = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfig_AngleBase
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Winkelbasis"),
        System.ComponentModel.Description("Basisrichtung, die als 0 (Osten) angesehen wird (in angegebenen Winkeleinheiten)"),
        System.ComponentModel.Category("Winkelausgabe")>
        Public Property RKVConfImport_AngleBase As Double
            Get
                ' The base angle is stored as entered, in whatever unit RKVConfig_AngleUnits
                ' holds. Changing the unit does not convert this value.
                Return My.Settings.RKVConfig_AngleBase
            End Get
            Set(value As Double)
                My.Settings.RKVConfig_AngleBase = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfig_AngleDirAsAcad
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Winkelrichtung"),
        System.ComponentModel.Description("Angabe, ob im oder gegen den Uhrzeigersinn gerechnet wird"),
         System.ComponentModel.Category("Winkelausgabe"),
         System.ComponentModel.TypeConverter(GetType(AngleDirectionConverter))>
        Public Property RKVConfImport_AngleDirAsAcad As Boolean
            Get
                Return My.Settings.RKVConfig_AngleDirAsAcad
            End Get
            Set(value As Boolean)
                My.Settings.RKVConfig_AngleDirAsAcad = value
            End Set
        End Property

        ''' <summary>
        ''' RKVErrObjLayer_Area
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("FehlerObj-LayerName"),
        System.ComponentModel.Description("Layername des Layers, auf welchem Fehlerschraffuren erstellt werden"),
        System.ComponentModel.Category("FehlerObjekt")>
        Public Property RKVErrObjLayer_Area As String
            Get
                Return My.Settings.RKVErrObjLayer_Area
            End Get
            Set(value As String)
                ' Empty or whitespace-only names are rejected with a message and the old layer
                ' name is kept. A name that is accepted is stored untrimmed, so "  Err " is saved
                ' with its spaces.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVErrObjLayer_Area = value
                Else
                    MsgBox("Layername muss zumindest ein Zeichen lang sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' RKVErrObjLayer_Label
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("FehlerLabel-LayerName"),
         System.ComponentModel.Description("Layername des Layers, auf welchem Markierungen fehlender oder fehlerhafter Label erstellt werden"),
         System.ComponentModel.Category("FehlerObjekt")>
        Public Property RKVErrObjLayer_Label As String
            Get
                Return My.Settings.RKVErrObjLayer_Label
            End Get
            Set(value As String)
                ' This uses the same rule as the area layer: whitespace-only names are rejected,
                ' and accepted names are stored with their spaces.
                If value.Trim.Length > 0 Then
                    My.Settings.RKVErrObjLayer_Label = value
                Else
                    MsgBox("Layername muss zumindest ein Zeichen lang sein")

                End If
            End Set
        End Property


        ''' <summary>
        ''' VGR_HatchToSegmentedOutline_SegDist
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Segmentierung"),
         System.ComponentModel.Description("Segmentierungsabstand in Zeichnungseinheiten für Flächengrenzen/Linien auf Basis komplexer Geometrietypen (z.B. Splines, Ellipsen und elliptische Bögen)"),
         System.ComponentModel.Category("allgemein")>
        Public Property RKVConfImport_Hatch2OutlineSegDist As Double
            Get
                Return My.Settings.RKVImport_Hatch2OutlineSegDist
            End Get
            Set(value As Double)
                ' Zero and negative distances are rejected with a message and the previous
                ' distance stays. Segmenting by 0 would give no usable step length.
                If value > 0 Then
                    My.Settings.RKVImport_Hatch2OutlineSegDist = value
                Else
                    MsgBox("Wert muss > 0.0 sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' RKVImport_Tolerance
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Toleranz Abstand"),
         System.ComponentModel.Description("Toleranz für Geometriepunktvergleiche (Abstand in Zeichnungseinheiten)"),
         System.ComponentModel.Category("allgemein")>
        Public Property RKVImport_Tolerance As Double
            Get
                Return My.Settings.RKVImport_Tolerance
            End Get
            Set(value As Double)
                ' The point tolerance must be strictly positive. A value of 0 or less is rejected,
                ' and the old tolerance stays in My.Settings.
                If value > 0 Then
                    My.Settings.RKVImport_Tolerance = value
                Else
                    MsgBox("Wert muss > 0.0 sein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' RKVAddFunc_RoomAreaDiffPercent
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Toleranz Flächenvergleich"),
          System.ComponentModel.Description("Toleranz für Flächenvergleiche (Angabe in Prozent)"),
          System.ComponentModel.Category("allgemein")>
        Public Property RKVAddFunc_RoomAreaDiffPercent As Double
            Get
                Return My.Settings.RKVAddFunc_RoomAreaDiffPercent
            End Get
            Set(value As Double)
                ' The value is read as percent, so 2.5 means 2.5 %. Zero and negative values are
                ' rejected and the old value is kept.
                If value > 0 Then
                    My.Settings.RKVAddFunc_RoomAreaDiffPercent = value
                Else
                    MsgBox("Wert muss > 0.0 sein")
                End If
            End Set
        End Property
    End Class

    ''' <summary>
    ''' objektklasse welche für das Funktionsmenü "Im- und Export" gilt
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class RkvSettings_Export
        ''' <summary>
        ''' SETTINGS_RKVEXPORT_ASMAPGUIDSDF
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(False),
         System.ComponentModel.DisplayName("aktiviert"),
         System.ComponentModel.Description("Exportieren der FM-Daten nach MapGuide-SDF"),
         System.ComponentModel.Category("Export MapGuideSDF"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_AsMapGuide As Boolean
            Get
                ' Browsable(False) hides this property from the grid, but code can still read and
                ' write it through the wrapper.
                Return RkvExportSettings.RKVConfExport_AsMapGuide
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_AsMapGuide = value
            End Set
        End Property


        ''' <summary>
        ''' : SETTINGS_RKVEXPORT_ASXML
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(False),
         System.ComponentModel.DisplayName("aktiviert"),
         System.ComponentModel.Description("Exportieren der FM-Daten nach RkvView-XML"),
         System.ComponentModel.Category("Export RKVViewXML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_AsXml As Boolean
            Get
                ' This property is hidden from the grid like the MapGuide flag, so the XML export
                ' switch cannot be changed from this panel.
                Return RkvExportSettings.RKVConfExport_AsXml
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_AsXml = value
            End Set
        End Property

        ''' <summary>
        ''' : RKVConfig_AsIFC
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True),
         System.ComponentModel.DisplayName("Export IFC"),
         System.ComponentModel.Description("Exportieren der FM-Daten nach RkvView-IFC"),
         System.ComponentModel.Category("Export IFC"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_AsIFC As Boolean
            Get
                Return RkvExportSettings.RKVConfExport_AsIFC
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_AsIFC = value
            End Set
        End Property

        ''' <summary>
        ''' : RKVConfig_IfcTemplate
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True),
         System.ComponentModel.DisplayName("Vorlage IFC-Pfad"),
         System.ComponentModel.Description("Pfad zu den IFC-Vorlagen"),
         System.ComponentModel.Category("Export IFC")>
        Public Property RKVConfImport_IFCTemplate As String
            Get
                Return RkvExportSettings.RKVConfImport_IFCTemplate
            End Get
            Set(value As String)
                RkvExportSettings.RKVConfImport_IFCTemplate = value
            End Set
        End Property

        ''' <summary>
        ''' : SETTINGS_RKVEXPORT_XMLCOMPRESSED
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True),
         System.ComponentModel.DisplayName("Export komprimiert"),
         System.ComponentModel.Description("XML-Daten komprimiert ausgeben"),
         System.ComponentModel.Category("Export XML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_XmlCompressed As Boolean
            Get
                Return RkvExportSettings.RKVConfExport_XmlCompressed
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_XmlCompressed = value
            End Set
        End Property

        ''' <summary>
        ''' : SETTINGS_RKVEXPORT_XMLCOMPRESSED
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True),
         System.ComponentModel.DisplayName("Export binär"),
         System.ComponentModel.Description("XML-Daten binär ausgeben (wenn deaktiviert, dann Ausgabe ASCII)"),
         System.ComponentModel.Category("Export XML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_XmlBinary As Boolean
            Get
                Return RkvExportSettings.RKVConfExport_XmlBinary
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_XmlBinary = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORT_ASDWF
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("aktiviert"),
         System.ComponentModel.Browsable(False),
         System.ComponentModel.Description("Exportieren der FM-Daten nach DWF"),
         System.ComponentModel.Category("Export DWF"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_AsDwf As Boolean
            Get
                ' This property is hidden from the grid, while the printer, page format and
                ' layer-0 options in the same category stay visible.
                Return RkvExportSettings.RKVConfExport_AsDwf
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_AsDwf = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORT_DWF_PRINTER
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Drucker"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("Druckername für Dwf-Export"),
         System.ComponentModel.Category("Export DWF")>
        Public Property RKVConfExport_DwfPrinter As String
            Get
                Return RkvExportSettings.RKVConfExport_DwfPrinter
            End Get
            Set(value As String)
                RkvExportSettings.RKVConfExport_DwfPrinter = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORT_DWF_PAGEFORMAT
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Seitenformat"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("Seitenformat für Dwf-Export"),
         System.ComponentModel.Category("Export DWF")>
        Public Property RKVConfExport_DwfPageFormat As String
            Get
                Return RkvExportSettings.RKVConfExport_DwfPageFormat
            End Get
            Set(value As String)
                RkvExportSettings.RKVConfExport_DwfPageFormat = value
            End Set
        End Property

        ''' <summary>
        ''' RKVConfExport_TurnOffLayerNull
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Layer 0 ausschalten"),
        System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("Soll der Layer 0 beim drucken ausgeschaltet werden"),
         System.ComponentModel.Category("Export DWF"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_TurnOffLayerNull As Boolean
            Get
                Return RkvExportSettings.RKVConfExport_TurnOffLayerNull
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_TurnOffLayerNull = value
            End Set
        End Property


        ''' <summary>
        ''' RKVConfExport_BricsMaxRasterResolution
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("MaxRasterResolution"),
        System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("Auflösung für Rasterimages in BricsCAD"),
         System.ComponentModel.Category("BricsCAD")>
        Public Property RKVConfExport_BricsMaxRasterResolution As UShort
            Get
                Return RkvExportSettings.RKVConfExport_BricsMaxRasterResolution
            End Get
            Set(value As UShort)
                ' The UShort type limits the resolution to 0 to 65535. Text outside that range
                ' fails conversion in the grid before this setter runs.
                RkvExportSettings.RKVConfExport_BricsMaxRasterResolution = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORT_REDL_DEFAULT_MAPGUIDE_OUTPUTDIR
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("MapGuide-AusgabeVerzeichnis"),
         System.ComponentModel.Browsable(False),
         System.ComponentModel.Description("Verzeichnis für MapGuide-Dateien"),
         System.ComponentModel.Category("Export Verzeichnisse")>
        Public Property RKVConfExport_MapGuide_OutputDirectory As String
            Get
                ' This property is hidden from the grid, so only the DWF/XML output directory and
                ' the DWG root directory can be edited here.
                Return RkvExportSettings.RKVConfExport_MapGuide_OutputDirectory
            End Get
            Set(value As String)
                RkvExportSettings.RKVConfExport_MapGuide_OutputDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORT_REDL_DEFAULT_DWFXML_OUTDIR
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("DWF/XML-AusgabeVerzeichnis"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("Verzeichnis für Dwf- und Xml-Dateien"),
         System.ComponentModel.Category("Export Verzeichnisse")>
        Public Property RKVConfExport_DwfXml_OutputDirectory As String
            Get
                Return RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory
            End Get
            Set(value As String)
                RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORT_REDL_DEFAULT_DWFXML_OUTDIR
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("DWG-Rootverzeichnis"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("Verzeichnis von dem aus der Pfad für die Exportdateien berechnet wird"),
         System.ComponentModel.Category("Export Verzeichnisse")>
        Public Property RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory As String
            Get
                Return RkvExportSettings.RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory
            End Get
            Set(value As String)
                RkvExportSettings.RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORTXML_INCL_GEWERK_ID
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("DateiNamen_incl_GewerkID"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("bestimmt, ob bei XML-Ausgabe der ID-Wert des Gewerks uebergeben werden soll"),
         System.ComponentModel.Category("Export XML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_XmlIncludesGewerkID As Boolean
            Get
                Return RkvExportSettings.RKVConfExport_XmlIncludesGewerkID
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_XmlIncludesGewerkID = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORTXML_INCL_GEWERK_ID
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Export nach neuer Struktur(2015)"),
         System.ComponentModel.Description("Soll nach neuer Struktur exportiert werden??"),
         System.ComponentModel.Category("Export XML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVImport_ExportMode2015 As Boolean
            Get
                Return RkvExportSettings.RKVImport_ExportMode2015
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVImport_ExportMode2015 = value
            End Set
        End Property


        ''' <summary>
        ''' SETTINGS_RKVEXPORTXML_INCL_GEWERK_ID
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Export als einzelnes Dokument"),
         System.ComponentModel.Description("Soll als einzelnes dokument exportiert werden"),
         System.ComponentModel.Category("Export XML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVImport_ExportSingleDocument As Boolean
            Get
                Return RkvExportSettings.RKVImport_ExportSingleDocument
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVImport_ExportSingleDocument = value
            End Set
        End Property

        ''' <summary>
        ''' SETTINGS_RKVEXPORTXML_INCL_GEWERK_ID
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Export SQL Datei"),
         System.ComponentModel.Browsable(True),
         System.ComponentModel.Description("SQL Datei schreiben"),
         System.ComponentModel.Category("Export XML"),
         System.ComponentModel.TypeConverter(GetType(TORTERIOTypeConv_Boolean))>
        Public Property RKVConfExport_WriteSQLFile As Boolean
            Get
                Return RkvExportSettings.RKVConfExport_WriteSQLFile
            End Get
            Set(value As Boolean)
                RkvExportSettings.RKVConfExport_WriteSQLFile = value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' objektklasse welche für das Funktionsmenü "Import von digitalen Korrekturen" gilt
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class RkvSettings_Markup

        ''' <summary>
        ''' RKVConfMarkUp_TemplateFolder
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.Browsable(True),
        System.ComponentModel.DisplayName("Vorlagenordner"),
         System.ComponentModel.Description("Ordner in dem sich die Dateien mit den Vorlageblöcken befinden"),
         System.ComponentModel.Category("Markup")>
        Public Property RKVConfExport_Markup As String
            Get
                ' The property name RKVConfExport_Markup is what the grid binds to, but the value
                ' lives in RkvMarkupSettings.RKVConfMarkUp_TemplateFolder.
                Return RkvMarkupSettings.RKVConfMarkUp_TemplateFolder
            End Get
            Set(value As String)
                RkvMarkupSettings.RKVConfMarkUp_TemplateFolder = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' objektklasse welche für das Funktionsmenü "CloudService" gilt
    ''' </summary>
    ''' <remarks></remarks>
    Friend Class RkvSettings_Cloud
        ''' <summary>
        ''' RKVExport_CloudUser
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Cloud Benutzer"),
         System.ComponentModel.Description("Benutzername für das Cloudservice"),
         System.ComponentModel.Category("allgemein")>
        Public Property RKVExport_CloudUser As String
            Get
                Return My.Settings.RKVExport_CloudUser
            End Get
            Set(value As String)
                My.Settings.RKVExport_CloudUser = value
                ' The new user name is stored before InitCloudUser is called, so the cloud setup
                ' is rebuilt after each change to the user, password or URL.
                InitCloudUser()
            End Set
        End Property

        ''' <summary>
        ''' RKVExport_CloudPassword
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Cloud Passwort"),
         System.ComponentModel.Description("Passwort Cloudservice"),
         System.ComponentModel.PasswordPropertyText(True),
         System.ComponentModel.Category("allgemein")>
        Public Property RKVExport_CloudPassword As String
            Get
                Return My.Settings.RKVExport_CloudPassword
            End Get
            Set(value As String)
                My.Settings.RKVExport_CloudPassword = value
                ' As with the user name, the password is written to My.Settings first and
                ' InitCloudUser runs after it. PasswordPropertyText hides the value in the grid,
                ' but it is still stored as plain text in the settings.
                InitCloudUser()
            End Set
        End Property

        ''' <summary>
        ''' RKVExport_CloudUrl
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        <System.ComponentModel.DisplayName("Cloud Url"),
         System.ComponentModel.Description("Url zum Cloudservice"),
         System.ComponentModel.Category("allgemein")>
        Public Property RKVExport_CloudUrl As String
            Get
                Return My.Settings.RKVExport_CloudUrl
            End Get
            Set(value As String)
                My.Settings.RKVExport_CloudUrl = value
                InitCloudUser()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Typeconverter für Boolean - Anzeige als Ja bzw. Nein im Form
    ''' </summary>
    ''' <remarks></remarks>
    Private Class TORTERIOTypeConv_Boolean
        Inherits System.ComponentModel.BooleanConverter

        ''' <summary>
        ''' Konvertierung von textueller Anzeige zu boolschem Wert
        ''' </summary>
        ''' <param name="context"></param>
        ''' <param name="culture"></param>
        ''' <param name="value"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            ' Only the text "Ja" is read as True, in any letter case ("ja", "JA"). Every other
            ' input becomes False, including "Nein", "True" and an empty string.
            Return value.ToString.ToUpper = "JA"
        End Function
        ''' <summary>
        ''' Konvertierung von boolschem Wert zu textueller Anzeige
        ''' </summary>
        ''' <param name="context"></param>
        ''' <param name="culture"></param>
        ''' <param name="value"></param>
        ''' <param name="destinationType"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            ' destinationType is ignored and the result is always "Ja" or "Nein". CBool also
            ' accepts numbers, where 0 gives "Nein" and any other number gives "Ja".
            Return IIf(CBool(value), "Ja", "Nein").ToString
        End Function
    End Class

    ''' <summary>
    ''' Typconverter für Winkeleinheiten-Anzeige
    ''' Wird verwendet für den Benutzen Textanzeige,
    ''' geht in den Settings um und verwendet stattdessen eine ID
    ''' </summary>
    ''' <remarks></remarks>
    Private Class AngleUnitConverter
        Inherits StringConverter
        ''' <summary>
        ''' Only the IDs 0, 1 and 2 are stored in RKVConfig_AngleUnits. Choosing "Grad (0-360)"
        ''' stores 1.
        ''' </summary>
        Private pID() As Integer = {0, 1, 2}
        Private pTexts() As String = {"Radiant (0-2*PI)", "Grad (0-360)", "Neugrad (0-400)"}

        ''' <summary>
        ''' Returning True makes the grid show a drop-down list of the texts from GetStandardValues.
        ''' </summary>
        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            ' The list shows the display texts and not the IDs. ConvertFrom maps the chosen text
            ' back to the ID that is stored.
            Return New TypeConverter.StandardValuesCollection(pTexts)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            Dim ret_value As Integer = -1
            ' The loop runs over the bounds of pID but also indexes pTexts, so the two arrays must
            ' stay the same length and in the same order. Each ID belongs to the text at the same
            ' position, for example pID(1) = 1 pairs with "Grad (0-360)".
            For iIdx As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                If pTexts(iIdx) = CStr(value) Then
                    ret_value = pID(iIdx)
                    Exit For
                End If
            Next

            ' If the text matches no list entry, -1 is returned. GetStandardValuesExclusive keeps
            ' the grid from accepting such text.
            Return ret_value
        End Function

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            Dim ret_value As String = "",
                found As Boolean = False
            For iIdx As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                ' Values are compared as strings, so an Integer 1 and the text "1" both match
                ' pID(1). A stored value outside 0 to 2, for example 5, is not found and falls
                ' through to the base conversion.
                If pID(iIdx).ToString = CStr(value) Then
                    ret_value = pTexts(iIdx)
                    found = True
                    Exit For
                End If
            Next
            If found = False Then
                ' The base StringConverter writes an unknown ID as its plain number, so the grid
                ' shows "5" instead of a blank cell.
                ret_value = CStr(MyBase.ConvertTo(context, culture, value, destinationType))
            End If
            Return ret_value
        End Function
    End Class

    ''' <summary>
    ''' This converter shows the path-check setting as readable text in a drop-down, while the
    ''' setting itself keeps an integer ID.
    ''' </summary>
    Private Class CheckLastPathTolerance
        Inherits StringConverter
        ''' <summary>
        ''' The IDs 0, 1 and 2 are stored in RKVConfig_CheckLastPathTolerance. Choosing "Warnung"
        ''' stores 1.
        ''' </summary>
        Private pID() As Integer = {0, 1, 2}
        Private pTexts() As String = {"Abbruch", "Warnung", "Ignorieren(nicht prüfen)"}

        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(pTexts)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            Dim ret_value As Integer = -1
            For iIdx As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                If pTexts(iIdx) = CStr(value) Then
                    ret_value = pID(iIdx)
                    Exit For
                End If
            Next

            ' If the text matches no list entry, -1 is returned, just as in AngleUnitConverter.
            Return ret_value
        End Function

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            Dim ret_value As String = "",
                found As Boolean = False
            For iIdx As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                If pID(iIdx).ToString = CStr(value) Then
                    ret_value = pTexts(iIdx)
                    found = True
                    Exit For
                End If
            Next
            If found = False Then
                ' A stored ID outside the list is shown as its plain number.
                ret_value = CStr(MyBase.ConvertTo(context, culture, value, destinationType))
            End If
            Return ret_value
        End Function
    End Class

    ''' <summary>
    ''' This converter shows the Boolean RKVConfig_AngleDirAsAcad as clockwise or counter-clockwise
    ''' text.
    ''' </summary>
    Private Class AngleDirectionConverter
        Inherits StringConverter
        ''' <summary>
        ''' True must stay paired with "gegen Uhrzeigersinn" and False with "im Uhrzeigersinn".
        ''' Swapping either array inverts the direction written to RKVConfig_AngleDirAsAcad.
        ''' </summary>
        Private pID() As Boolean = {True, False}
        Private pTexts() As String = {"gegen Uhrzeigersinn", "im Uhrzeigersinn"}

        Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
            Return True
        End Function

        Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
            Return New TypeConverter.StandardValuesCollection(pTexts)
        End Function

        Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
            ' If the text matches no entry, the result stays True, which the list pairs with
            ' "gegen Uhrzeigersinn".
            Dim ret_value As Boolean = True

            For iIdx As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                If pTexts(iIdx) = CStr(value) Then
                    ret_value = pID(iIdx)
                    Exit For
                End If
            Next

            Return ret_value
        End Function

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
            Dim ret_value As String = "",
                found As Boolean = False
            For iIdx As Integer = pID.GetLowerBound(0) To pID.GetUpperBound(0)
                ' CStr of a Boolean gives "True" or "False", the same as Boolean.ToString, so the
                ' stored setting matches its pID entry here.
                If pID(iIdx).ToString = CStr(value) Then
                    ret_value = pTexts(iIdx)
                    found = True
                    Exit For
                End If
            Next
            If found = False Then ret_value = CStr(MyBase.ConvertTo(context, culture, value, destinationType))
            Return ret_value
        End Function
    End Class

End Class
