Imports System.IO
Imports System.Xml.Linq

Namespace RKV
    ''' <summary>
    ''' The export settings (DWF, XML, IFC, MapGuide output). They are shared, so every caller sees
    ''' the same values. They are kept apart from My.Settings in their own file in the user's
    ''' application data folder, read on first use and written only by saveSettings.
    ''' </summary>
    Public Class RkvExportSettings

        Private Shared pValues As Dictionary(Of String, String) = Nothing

        Private Shared ReadOnly SettingsFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TORTERIO", "RKV", "RkvExportSettings.xml")

        Private Shared Function Values() As Dictionary(Of String, String)
            If pValues Is Nothing Then
                pValues = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                If File.Exists(SettingsFile) Then
                    For Each el As XElement In XDocument.Load(SettingsFile).Root.Elements("Setting")
                        pValues(el.Attribute("Name").Value) = el.Value
                    Next
                End If
            End If
            Return pValues
        End Function

        Protected Shared Function GetValue(name As String, defaultValue As Object) As Object
            Dim tVal As String = Nothing
            If Values.TryGetValue(name, tVal) Then
                Try
                    Return Convert.ChangeType(tVal, defaultValue.GetType, Globalization.CultureInfo.InvariantCulture)
                Catch ex As Exception
                    Return defaultValue
                End Try
            End If
            Return defaultValue
        End Function

        Protected Shared Sub SetValue(name As String, value As Object)
            Values(name) = Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
        End Sub

        ''' <summary>
        ''' Writes all export settings to the settings file.
        ''' </summary>
        Public Shared Sub saveSettings()
            Dim tDoc As New XDocument(New XElement("RkvExportSettings",
                From kv In Values() Select New XElement("Setting", New XAttribute("Name", kv.Key), kv.Value)))
            Directory.CreateDirectory(Path.GetDirectoryName(SettingsFile))
            tDoc.Save(SettingsFile)
        End Sub

        Public Shared Property RKVConfExport_AsDwf As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_AsDwf", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_AsDwf", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_AsIFC As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_AsIFC", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_AsIFC", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_AsMapGuide As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_AsMapGuide", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_AsMapGuide", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_AsXml As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_AsXml", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_AsXml", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_BricsMaxRasterResolution As UShort
            Get
                Return CUShort(GetValue("RKVConfExport_BricsMaxRasterResolution", CUShort(0)))
            End Get
            Set(value As UShort)
                SetValue("RKVConfExport_BricsMaxRasterResolution", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_DwfPageFormat As String
            Get
                Return CStr(GetValue("RKVConfExport_DwfPageFormat", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfExport_DwfPageFormat", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_DwfPrinter As String
            Get
                Return CStr(GetValue("RKVConfExport_DwfPrinter", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfExport_DwfPrinter", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_DwfXml_OutputDirectory As String
            Get
                Return CStr(GetValue("RKVConfExport_DwfXml_OutputDirectory", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfExport_DwfXml_OutputDirectory", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory As String
            Get
                Return CStr(GetValue("RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfExport_DwfXml_OutputDirectoryDWGRootDirectory", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_DwfXml_OutputDirectorySub As String
            Get
                Return CStr(GetValue("RKVConfExport_DwfXml_OutputDirectorySub", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfExport_DwfXml_OutputDirectorySub", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_MapGuide_OutputDirectory As String
            Get
                Return CStr(GetValue("RKVConfExport_MapGuide_OutputDirectory", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfExport_MapGuide_OutputDirectory", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_TurnOffLayerNull As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_TurnOffLayerNull", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_TurnOffLayerNull", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_WriteSQLFile As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_WriteSQLFile", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_WriteSQLFile", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_XmlBinary As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_XmlBinary", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_XmlBinary", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_XmlCompressed As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_XmlCompressed", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_XmlCompressed", value)
            End Set
        End Property

        Public Shared Property RKVConfExport_XmlIncludesGewerkID As Boolean
            Get
                Return CBool(GetValue("RKVConfExport_XmlIncludesGewerkID", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVConfExport_XmlIncludesGewerkID", value)
            End Set
        End Property

        Public Shared Property RKVConfImport_IFCTemplate As String
            Get
                Return CStr(GetValue("RKVConfImport_IFCTemplate", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfImport_IFCTemplate", value)
            End Set
        End Property

        Public Shared Property RKVImport_ExportMode2015 As Boolean
            Get
                Return CBool(GetValue("RKVImport_ExportMode2015", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVImport_ExportMode2015", value)
            End Set
        End Property

        Public Shared Property RKVImport_ExportSingleDocument As Boolean
            Get
                Return CBool(GetValue("RKVImport_ExportSingleDocument", False))
            End Get
            Set(value As Boolean)
                SetValue("RKVImport_ExportSingleDocument", value)
            End Set
        End Property
    End Class
    ''' <summary>
    ''' The settings of the import of digital corrections (markups), kept with the export settings
    ''' in the same file and written by the same saveSettings.
    ''' </summary>
    Public Class RkvMarkupSettings
        Inherits RkvExportSettings

        ''' <summary>The folder of the drawings that hold the markup template blocks.</summary>
        Public Shared Property RKVConfMarkUp_TemplateFolder As String
            Get
                Return CStr(GetValue("RKVConfMarkUp_TemplateFolder", ""))
            End Get
            Set(value As String)
                SetValue("RKVConfMarkUp_TemplateFolder", value)
            End Set
        End Property
    End Class
End Namespace

''' <summary>
''' The export settings as an object, for callers outside namespace RKV that write
''' "With RkvExportSettings" (its members are shared, so any instance reads the same values).
''' </summary>
<HideModuleName()>
Public Module RkvSettingsObjects
    Public ReadOnly RkvExportSettings As New RKV.RkvExportSettings
    Public ReadOnly RkvMarkupSettings As New RKV.RkvMarkupSettings
End Module
