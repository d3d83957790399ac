' Imports drawings and plots rooms on top of the shared RKVGeomLib, RKVConfigDb and RKVExport
' helpers. doImport moves each requested drawing through a fixed chain: prepare, clear old markers
' and results, run extra functions, collect results, check IDs against other drawings, write to
' the database, export, log. Most steps run only while stepFailed is still False. A configuration
' file name ending in ".webdef" switches to web mode: no translation or check lists, no end-date
' steps, and in-memory tables plus export files are zipped and posted. doRaumPlot collects one
' room trade's areas and gives each to doPlot, which marks, fills attributes, zooms and plots.
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.Collections

Imports System.IO
Imports System.Xml.Serialization

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports AcadInterop = Autodesk.AutoCAD.Interop
Imports AcadInteropCommon = Autodesk.AutoCAD.Interop.Common

Imports System.Data.OleDb
Imports System.Data
Imports Ionic.Zip

Imports TORTERIO.Geom.Functions
Imports TORTERIO.TORTERIOTools
Imports TORTERIO.TORTERIOTools.TORTERIOMessaging
Imports TORTERIO.TORTERIOAcadConn

Imports RKVBase
Imports TORTERIO.RKV.functions

Namespace RKV
''' <summary>
''' Every member is Shared, so the class is used without instances; its methods exchange state only
''' through parameters and the static fields of RKVGeomLib, RKVConfigDb and RKVAddFuncItem.
''' </summary>
Public Class RKVImport

    ''' <summary>
    ''' Passed in the drawing collection instead of a path to mean the active document. doImport
    ''' compares it after ToUpper, so any casing of this text selects the current drawing. The
    ''' Finally block in doImport compares against it too, to tell drawings it opened from
    ''' the current one.
    ''' </summary>
    Public Const ImportSynonym_CurrentDwg As String = "<CURRENT_DWG>"

    ''' <summary>
    ''' Holt dwg namen zugriff von Resault Objekten
    ''' </summary>
    ''' <param name="ResObjs"></param>
    ''' <param name="ignoreGewerke"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function GetDwgNames2ResObjs(ByVal ResObjs As List(Of RKVResultObj), _
                                                ByVal ignoreGewerke As String) As String()
        ' Builds a list of drawing names that the database already records for the IDs in ResObjs,
        ' and writes one log line per matching ID to DoubleIDs.log next to the configuration file.
        ' Returns Nothing when no name is found, which DwgNameCheck treats as the OK case.
        ' Example: IDs R1 and R2 both stored for "EG.dwg" give the array {"EG.dwg"} and two log
        ' lines.
        Dim dwgsStr As String = ""
        ' StringDictionary keys are case-insensitive, so an ignore entry matches a trade ID
        ' regardless of letter case.
        Dim myIgnores As New Specialized.StringDictionary

        If ignoreGewerke <> String.Empty Then
            ' ignoreGewerke is a semicolon-separated list of trade IDs; for example "3;7" keeps
            ' the results of trades 3 and 7 out of the lookup.
            Dim myIgnoreArr() As String = ignoreGewerke.Split(";".ToCharArray)
            For Each ignoredID As String In myIgnoreArr
                myIgnores(ignoredID) = ignoredID
            Next
        End If
        ' Gets one text line per looked-up ID that has a recorded drawing, for the log file;
        ' unlike dwgsStr it keeps repeated drawing names, so several IDs in one other drawing each
        ' appear.
        Dim logText As String = ""

        ' With no result objects nothing is queried and the log file is left as it was; the
        ' function then returns Nothing.
        If Not ResObjs Is Nothing AndAlso ResObjs.Count > 0 Then
            For Each myResObj As RKVResultObj In ResObjs

                If myIgnores.ContainsKey(myResObj.GewerkID.ToString) Then Continue For
                ' IDs that are blank after trimming are not looked up, so unnamed areas never
                ' trigger the other-drawing warning.
                If myResObj.pIDResultValue.Trim = String.Empty Then Continue For
                ' One query per ID; quotes in the ID are doubled so they stay inside the SQL
                ' string literal. The condition joins 'X' and END_DATE with the database's string
                ' operator and requires the result to equal 'X', so rows carrying a non-empty end
                ' date do not match. Only the single value returned by RunSkalar is used for each
                ' ID.
                Dim storedName As Object = RKVConfigDb.RunSkalar("SELECT DWG_NAME FROM " & RKVDataTableNames(4) & " where RKV_ID='" & myResObj.pIDResultValue.Replace("'", "''") & "' AND 'X' " & RKVConfigDb.StringAndOperator & " END_DATE = 'X'")
                If Not storedName Is Nothing Then
                    Dim dwgName As String = storedName.ToString
                    If dwgName <> String.Empty Then
                        ' A name is appended only if it is not yet an entry of the accumulated
                        ' text, compared upper-cased, so each drawing is listed once in the
                        ' result.
                        If Not (";" & dwgsStr).ToUpper.Contains(";" & dwgName.ToUpper & ";") Then
                            dwgsStr &= dwgName & ";"
                        End If
                        logText &= "ID: '" & myResObj.pIDResultValue & "' Gewerk: " & myResObj.GewerkID & " DWG: " & dwgName & vbCrLf
                    End If
                End If

            Next

            ' Logdatei für Doppelte IDs schreiben

            Try
                ' The log sits in the folder of the configuration file and is replaced on every
                ' call, so it reflects only the last drawing checked. Any file error is swallowed
                ' so logging cannot stop the import.
                Dim LogFileName As String = Path.Combine(Path.GetDirectoryName(RKVConfigDb.pRKVConfig_MdbFullFileName), "DoubleIDs.log")
                If File.Exists(LogFileName) Then
                    File.Delete(LogFileName)
                End If
                File.WriteAllText(LogFileName, logText)
            Catch ex As Exception

            End Try

        End If

        ' The trailing separator is removed before splitting so the array has no empty last
        ' element; "A.dwg;B.dwg;" becomes {"A.dwg","B.dwg"}.
        dwgsStr = dwgsStr.Trim
        If dwgsStr.EndsWith(";") Then
            dwgsStr = dwgsStr.Substring(0, dwgsStr.Length - 1)
        End If
        If dwgsStr <> String.Empty Then
            Return dwgsStr.Split(";".ToCharArray)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Decides whether the import may go on given the drawings already recorded for this drawing's
    ''' IDs. No names, or exactly one name equal to CurdwgName ignoring case, passes silently. Any
    ''' other case shows a warning. Only when RKVConfig_CheckLastPathTolerance is 1 does the box
    ''' offer a choice: Yes/No for one other drawing, OK/Cancel for several, and Yes or OK returns
    ''' True. With any other setting the box has only OK and the result is False, which stops that
    ''' drawing. Example: {"EG.dwg","OG.dwg"} with setting 1 and OK clicked returns True.
    ''' </summary>
    Private Shared Function DwgNameCheck(ByVal Olddwgnames() As String, ByVal CurdwgName As String) As Boolean

        ' Keine zeichnungsnamen => Ok
        ' neue Zeichnung == alte Zeichnung => Ok
        ' TORTERIO_CURDWG wird wohl nicht vorkommen, aber was wenn...?
        ' Bei mehreren Zeichnungsnamen => Schauen ob ich Mehrfachzeichnungsimport bin, dann gibt es keinen Grund, nach zu fragen (Ich gehe davon aus, dass da ein Knopf zum klicken da sein sollte (OK in diesem Fall oder Abbruch)
        '                                Wenn nicht, kann ich nach fragen, ob bewusste Überschreibung (auch Abbruch)

        If Olddwgnames Is Nothing OrElse Olddwgnames.Length = 0 Then
            ' OK
            Return True

        ElseIf Olddwgnames.Length = 1 AndAlso Olddwgnames(0).ToUpper = CurdwgName.ToUpper Then
            Return True

        Else

            ' The tolerance setting is read from the shared settings instance, not from the
            ' RKVSettings object that doImport receives.
            Dim mySettings As RKVSettings = RKVCurrentSettings.getSharedInstance
            Dim mayContinue As Boolean = False
            If mySettings.RKVConfig_CheckLastPathTolerance = 1 Then
                mayContinue = True
            End If

            If Olddwgnames.Length = 1 AndAlso Olddwgnames(0).ToUpper <> CurdwgName.ToUpper Then


                Dim sMsg As String = "Eine oder mehrere IDs in dieser Zeichnung kommen schon in der Zeichnung '" & Olddwgnames(0) & "' vor. " & vbCrLf _
                & "Bitte kontrollieren Sie ob dies beabsichtigt ist."
                If mayContinue Then
                    sMsg &= vbCrLf & "Wollen Sie trotzdem fortfahren?"
                End If

                ' The dialog style follows the setting, so with the question disabled the user can
                ' only acknowledge and the drawing is rejected below.
                Dim oRes As MsgBoxResult = MsgBox(sMsg, If(mayContinue = True, MsgBoxStyle.YesNo, MsgBoxStyle.OkOnly))
                If mayContinue = True AndAlso oRes = MsgBoxResult.Yes Then
                    Return True

                Else
                    Return False
                End If

            Else
                ' Arrays of length 0 and 1 are handled above, so at this point the array holds at
                ' least two drawing names.
                If Olddwgnames.Length > 0 Then

                    Dim sMsg As String = "Eine oder mehrere IDs in dieser Zeichnung kommen schon in folgenden Zeichnungen vor '"

                    Dim oRes As MsgBoxResult

                    ' Each name is followed by ", ", so the quoted list in the message ends with a
                    ' comma and space before the closing quote.
                    For Each olddwgname As String In Olddwgnames
                        sMsg &= olddwgname & ", "
                    Next
                    sMsg &= "' vor. " & vbCrLf _
                            & "Bitte kontrollieren Sie ob dies beabsichtigt ist."

                    oRes = MsgBox(sMsg, If(mayContinue = True, MsgBoxStyle.OkCancel, MsgBoxStyle.OkOnly))

                    If mayContinue = True AndAlso oRes = MsgBoxResult.Ok Then
                        Return True

                    Else
                        Return False
                    End If

                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Compares only the file-name parts of two paths, ignoring folders and case; "C:\a\EG.dwg" and
    ''' "D:\b\eg.DWG" count as equal. Any exception while reading either path, including a Nothing
    ''' argument reaching ToUpper, yields False.
    ''' </summary>
    Private Shared Function DwgNameOnlyCheck(ByVal oldDwgPath As String, ByVal curDwgPath As String) As Boolean
        Try
            Dim oldName As String = Path.GetFileName(oldDwgPath).ToUpper
            Dim curName As String = Path.GetFileName(curDwgPath).ToUpper
            If oldName = curName Then
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function


    ''' <summary>
    ''' Übernehmen
    ''' </summary>
    ''' <param name="DwgFilesColl"></param>
    ''' <param name="GewerkItems"></param>
    ''' <param name="ConfigItem"></param>
    ''' <remarks></remarks>
    Public Shared Sub doImport(ByRef DwgFilesColl As Collection, _
                               ByRef GewerkItems As List(Of RKVGewerkItem), _
                               ByVal ConfigItem As RKVConfigItem, _
                               ByVal DrawIdErrors As Boolean, _
                               ByVal CheckErrorsExtended As Boolean, _
                               ByVal SaveToDB As Boolean, _
                               ByVal RKVViewExport As Boolean, _
                               ByRef RKVSettings As RKVSettings, _
                               ByVal PathFromMultiImp As String, _
                               ByVal RebuildStructure As Boolean, _
                               ByVal DrawSuccessHatch As Boolean, _
                               ByVal ignoreMoreViewports As Boolean, _
                               ByVal DoCheckOnly As Boolean)


        ' Handles each entry of DwgFilesColl, a path or ImportSynonym_CurrentDwg, in collection
        ' order. DrawIdErrors and CheckErrorsExtended feed result collection and checking,
        ' SaveToDB enables the database steps, RKVViewExport the view export, and DoCheckOnly
        ' bypasses the other-drawing ID prompt. Errors in one drawing are reported through
        ' MessageAdd and the loop continues with the next; nothing is returned to the caller. A
        ' missing or empty collection only produces an error message.
        If Not DwgFilesColl Is Nothing AndAlso DwgFilesColl.Count > 0 Then

            ' The name of the layout active before the run is kept upper-cased and restored at the
            ' end of each drawing's processing.
            Dim activeLayoutName As String = LayoutManager.Current.CurrentLayout.ToUpper

            ' Spacial Variante direkt holen
            Dim AttTransList As Collection = Nothing

            ' Attribute translations come from the local configuration database. In web mode
            ' (.webdef) the list stays Nothing and is passed on as Nothing to the extra functions,
            ' result collection, export and geometry saving.
            If Not RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" Then
                AttTransList = RKVConfigDb.getAttTranslateStrings()
            End If

            ' RKV Check Varianten holen
            Dim RKVCheckAttValueItems As List(Of RKVCheckAttValueItem) = Nothing
            ' Check definitions are loaded only for the extended check and never in web mode;
            ' otherwise Nothing goes to getResultGeomObjects and checkRKVResultObjects.
            If CheckErrorsExtended Then
                If Not RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" Then
                    RKVCheckAttValueItems = RKVConfigDb.getCheckAttValueItems()
                End If
            End If

            ' Tabellenname zurücksetzen
            RKVGeomLib.lastTableName = ""

            'Reset von DTP Table
            RKVGeomLib.DTDrawingRef = Nothing

            ' Each entry is handled in its own Try, so a failure is reported for that drawing
            ' only. The Finally releases the lock and calls finalizeDwgAfterHandling even when
            ' opening failed and acDoc is Nothing.
            For Each sDwgName As String In DwgFilesColl

                Dim acDoc As Autodesk.AutoCAD.ApplicationServices.Document = Nothing
                Dim lock As DocumentLock = Nothing

                Try

                    ' This flag gates most later steps for the drawing: a step runs only while it
                    ' is False, and a failing step turns it True. The extra functions, the layout
                    ' lookup and saveLog run regardless of it.
                    Dim stepFailed As Boolean = False

                    ' Comparing after ToUpper against the upper-case synonym makes the check
                    ' case-insensitive; any other entry is opened as a file through the COM
                    ' document collection.
                    If sDwgName.ToUpper = ImportSynonym_CurrentDwg Then
                        acDoc = TORTERIOAcConn.AcadDocument_Current

                    Else
                        acDoc = AcadVersionSpecific.openAcadDocument(TORTERIOAcConn.AcadDocCOLL, sDwgName, False)

                    End If

                    If acDoc Is Nothing Then

                        If sDwgName.ToUpper = ImportSynonym_CurrentDwg Then
                            MessageAdd("Fehler beim Zugriff auf die aktuelle Zeichnung. Stellen sie bitte sicher, daß Sie eine Zeichnung geöffnet haben.", _
                                       "RKVImport-->DoImport", Nothing, MsgTypes.Error, False, Nothing)

                        Else
                            MessageAdd("Fehler beim Zugriff auf die Zeichnung(" & sDwgName & "). Stellen sie bitte sicher, daß die Datei zugreifbar ist.", _
                                       "RKVImport-->DoImport", Nothing, MsgTypes.Error, False, Nothing)
                        End If


                    Else

                        ' acDoc.Name is used rather than the collection entry, so the
                        ' current-document case also yields a real file name here.
                        Dim sDwgFileName As String = IO.Path.GetFileNameWithoutExtension(acDoc.Name)
                        ' This is only a warning; a file name such as "EG.Teil1.dwg" still goes
                        ' through the import.
                        If sDwgFileName.Contains(".") Then
                            MessageAdd("Der Dateiname enthält ungültige Zeichen(.)", "Import", Nothing, MsgTypes.Warning, False, Nothing)
                        End If

                        ' DWG vorbereiten du LayerArray und LayoutArray zurückgeben
                        If Not acDoc Is Nothing Then lock = acDoc.LockDocument()
                        ' A missing document lock is treated like an open error, so none of the
                        ' preparation and cleanup steps run.
                        If Not stepFailed Then stepFailed = lock Is Nothing

                        '##########################################################################################################################################
                        '01. DWG vorbereiten (Geht nur im Modelspace?!?, Layout protokollieren; Model is current und nur eine Viewport aktiv??)
                        '##########################################################################################################################################

                        If Not stepFailed Then stepFailed = Not RKVGeomLib.prepareDwgForHandling(acDoc, "Model")

                        '##########################################################################################################################################
                        ' 02 Prüfen ob die registered Applications vorhanden sind
                        '##########################################################################################################################################
                        If stepFailed = False Then stepFailed = Not RKVGeomLib.registerEedAppNames(acDoc)

                        '##########################################################################################################################################
                        '04. Alte fehlerObjekte (roter Kreis löschen)
                        '##########################################################################################################################################

                        If Not stepFailed Then stepFailed = Not RKVGeomLib.deleteErrorObjects(acDoc, RKVSettings)

                        '##########################################################################################################################################
                        '05. vorherige ResultObjekte löschen
                        '##########################################################################################################################################

                        If Not stepFailed Then stepFailed = Not RKVGeomLib.deletePreviousResultObjects(acDoc, GewerkItems)

                        '##########################################################################################################################################
                        '06. vorherige Erfolgflächenhatches löschen
                        '##########################################################################################################################################

                        If Not stepFailed Then stepFailed = Not RKVGeomLib.deleteSuccessHatch(acDoc, My.Settings.RKVSuccessHatchLayer)


                        '##########################################################################################################################################
                        'Nachbildungsobjekte löschen
                        '##########################################################################################################################################
                        If Not stepFailed Then stepFailed = Not RKVGeomLib.deleteAECTempObjs(acDoc)

                        ' In dieser Zeichnung abarbeiten LOOP

                        ''''''''''''''''''''''''''''''''''''''''''''
                        ' Event Hechseln und aufrufen 
                        ''''''''''''''''''''''''''''''''''''''''''''
                        If ConfigItem.Execute_AddFuncIDs <> String.Empty Then

                            ' Configured extra functions run before any results are collected.
                            ' Commas and semicolons are both accepted as separators, so "4,9;12"
                            ' runs functions 4, 9 and 12 in that order. Each entry is parsed with
                            ' CInt, so a non-numeric entry throws and the outer Catch abandons
                            ' the whole drawing. A blank entry is skipped.
                            Dim addFuncIDStr() As String = ConfigItem.Execute_AddFuncIDs.Replace(",", ";").Split(";".ToCharArray)
                            For Each addFuncID As String In addFuncIDStr
                                If addFuncID.Trim = String.Empty Then Continue For
                                ' SelectedItem is shared static state; it is overwritten for each
                                ' ID and left pointing at the last one looked up.
                                RKVAddFuncItem.SelectedItem = RKVAddFuncItem.GetAddFuncItemByID(CInt(addFuncID))
                                If Not RKVAddFuncItem.SelectedItem Is Nothing Then

                                    ' Funktion ausführen
                                    Try
                                        ' The trade list comes from the extra function's own
                                        ' configuration ID, not from this import's GewerkItems. A
                                        ' failure is reported but does not set stepFailed, so the
                                        ' import goes on.
                                        Dim addFuncGewerkItems As List(Of RKVGewerkItem) = RKVConfigDb.getGewerkItems(RKVAddFuncItem.SelectedItem.ConfigID)
                                        ' Keine Fenster und kein RKVImport Connector mitgeben
                                        If Not RKVAddFunc.execAddFunc(RKVAddFuncItem.SelectedItem, addFuncGewerkItems, AttTransList, RKVCurrentSettings.getSharedInstance) Then
                                            MessageAdd("Zusatzfunktion (" & RKVAddFuncItem.SelectedItem.FuncBez & ") konnte nicht fehlerfrei durchgeführt werden", _
                                            "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, MsgTypes.Error, False, Nothing)
                                        End If
                                    Catch ex As Exception
                                        MessageAdd("Unbekannter Fehler bei Ausführung der Zusatzfunktion" _
                                                   , "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", ex, MsgTypes.Error, False, Nothing)
                                    End Try


                                Else
                                    MessageAdd("Zusatzfuncktion nicht gefunden", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, MsgTypes.Error, False, Nothing)
                                End If
                            Next
                        End If

                        '##########################################################################################################################################
                        ' 10 Bereich Rechteck mit
                        ' RKV ID mitzeichnen
                        ' ObjekteZuordnen
                        '##########################################################################################################################################
                        Dim ResultObjects As List(Of RKVResultObj) = Nothing

                        ' Export layouts are found by the configured block name and layer before
                        ' the trade check, so they are available to the image step, the export and
                        ' saveLog even when GewerkItems is empty.
                        Dim exportLayouts As List(Of TORTERIOLayout) = RKVExport.getDwfLayouts(acDoc, ConfigItem.ExportDwfBlockName, ConfigItem.ExportDwfBlockLayer)

                        ' Without trades no result objects are collected, the ID check, database
                        ' and check steps are skipped, and ResultObjects stays Nothing for the
                        ' export and log calls.
                        If Not GewerkItems Is Nothing AndAlso GewerkItems.Count > 0 Then

                            If Not stepFailed Then stepFailed = Not RKVGeomLib.getResultGeomObjects(acDoc, _
                                                                                         GewerkItems, _
                                                                                         ConfigItem.ConfigID, _
                                                                                         DrawIdErrors, _
                                                                                         RKVCheckAttValueItems, _
                                                                                         AttTransList, _
                                                                                         ResultObjects, _
                                                                                         RKVCurrentSettings.getSharedInstance)


                            '##########################################################################################################################################
                            'Liste der Bereiche, IDs, die auschliesslich in dieser ZE
                            'vorkommen, abrufen
                            'Name DB_Name=aktueller DWG => OK
                            'Name DB_Name<>Aktueller => Achtung
                            'Für die Importzeichnung immer überprüfen ob ein Eintrag in der DB schon vorhanden ist
                            '##########################################################################################################################################

                            Dim storedDwgNames As String() = Nothing
                            ' Setting value 2 disables the duplicate-ID lookup; the array then
                            ' stays Nothing and DwgNameCheck passes. Other values look the IDs up,
                            ' and value 1 turns the warning into a question.
                            If Not (RKVCurrentSettings.getSharedInstance.RKVConfig_CheckLastPathTolerance = 2) Then
                                storedDwgNames = GetDwgNames2ResObjs(ResultObjects, RKVCurrentSettings.getSharedInstance.RKVConfig_CheckLastPathToleranceIgnoreGewerke)
                            End If


                            ' An earlier error stays. DoCheckOnly short-circuits the OrElse, so in
                            ' check-only runs no dialog appears; otherwise the flag follows the
                            ' outcome of DwgNameCheck.
                            stepFailed = stepFailed OrElse Not (DoCheckOnly OrElse DwgNameCheck(storedDwgNames, acDoc.Name))

                            ' Ab hier OK

                            ' Bilder in MultipleExport signaliesieren 
                            If Not stepFailed Then
                                ' Layout images are evaluated only when something will be written
                                ' or exported. Each export layout gets the corner points of its
                                ' viewport area, which BewerteElemLayout receives together with
                                ' the result objects and the multi-import path.
                                If SaveToDB OrElse RKVViewExport Then
                                    If Not exportLayouts Is Nothing Then
                                        For Each exportLayout As TORTERIOLayout In exportLayouts

                                            ' Zeichenfläche für Viewport berechnen.
                                            Dim myPoints As Point3dCollection = RKVExport.GetViewPEdges(acDoc, exportLayout.objID, False)
                                            MultiLayout.BewerteElemLayout(acDoc, exportLayout, ResultObjects, myPoints, RKVSettings, PathFromMultiImp, RebuildStructure)

                                        Next
                                    End If
                                End If
                            End If
                            ' 11 Wiederholen für alle Zeichnungen
                            ' 12 Checken ob ein anderes "+" unter dem Reftextlink
                            '        liegt, falls NEIN: Error

                            ' Globale, ResultIDs checken,
                            ' RKVCheckAttValue ItemsTyp=1 checken, und entsprechende Infos anhängen
                            ' => liegt irgendeine ID außerhalb => Error
                            ' => keine ID vorhanden => Error
                            ' Nach dem Einfügen auch die DB Enddatum löschungen und update eintrage
                            If Not stepFailed Then stepFailed = Not RKVGeomLib.checkRKVResultObjects(acDoc, _
                                                                                           ResultObjects, _
                                                                                           GewerkItems, _
                                                                                           RKVCheckAttValueItems, _
                                                                                           DrawIdErrors, _
                                                                                           RKVCurrentSettings.getSharedInstance, _
                                                                                           DrawSuccessHatch, _
                                                                                           My.Settings.RKVSuccessHatchLayer)


                            ' The collected result objects are handed to the error output list; a
                            ' False return stops the database steps that follow.
                            If Not stepFailed Then stepFailed = Not TORTERIO.F_ErrOutput.setErrObjList(ResultObjects)


                            ' RKV Viedefinition u Eintrag String etwas anders
                            If RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" Then
                                RKVSettings.RKVConfig_WriteGeometrytable = True
                            Else
                                Try
                                    RKVSettings.RKVConfig_WriteGeometrytable = False
                                    ' Queries the SQL Server catalog view sys.tables for
                                    ' T_ITEMS_GEOM. Any exception, for example on a database
                                    ' without that view, is swallowed and leaves the flag False.
                                    Dim dt As System.Data.DataTable = RKVConfigDb.RunQuery("Select name from sys.tables where name = 'T_ITEMS_GEOM'", True)
                                    If Not dt Is Nothing AndAlso dt.Rows.Count > 0 Then
                                        RKVSettings.RKVConfig_WriteGeometrytable = True
                                    End If

                                Catch ex As Exception

                                End Try
                            End If

                            If Not RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" Then
                                ' Database writing runs in three ordered steps, each only if the
                                ' previous one succeeded: end dates are marked first, then
                                ' geometry is saved, then the end dates are updated. Web mode
                                ' skips both end-date steps and only saves geometry.
                                If Not stepFailed AndAlso SaveToDB Then stepFailed = Not setDbEndDatesTemp(acDoc, GewerkItems, RKVSettings)
                            End If
                            If Not stepFailed AndAlso SaveToDB Then stepFailed = Not saveGeomToDB(acDoc, AttTransList, ResultObjects, RKVSettings)
                            If Not RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" Then
                                If Not stepFailed AndAlso SaveToDB Then stepFailed = Not setDbEndDatesUpdate(acDoc, GewerkItems, RKVSettings)
                            End If
                        End If

                        '##########################################################################################################################################
                        '13. alle Zeichnungen ausgeben
                        ' IsoExportDWF Umstellung Raumplot
                        '##########################################################################################################################################
                        If Not stepFailed AndAlso RKVViewExport Then

                            ' Inside this branch RKVViewExport is True, so the DWF and XML flags
                            ' passed here are True whatever the export settings say; IFC follows
                            ' its setting alone. A False result is reported and sets the error
                            ' flag, though saveLog below still runs.
                            If Not RKVExport.exportGeom(acDoc, _
                                      ConfigItem, _
                                      GewerkItems, _
                                      ResultObjects, _
                                      RKVViewExport Or RkvExportSettings.RKVConfExport_AsDwf, _
                                      RKVViewExport Or RkvExportSettings.RKVConfExport_AsXml, _
                                      AttTransList, _
                                      RKVCurrentSettings.getSharedInstance, _
                                      lock, _
                                      My.Settings.RKVPlotFunctions_CopyLayout, _
                                      exportLayouts, _
                                      PathFromMultiImp, _
                                      RebuildStructure, _
                                      RKVSettings.RKVConfig_Xref2RkvView, _
                                      False, RkvExportSettings.RKVConfExport_AsIFC) Then

                                MessageAdd("Fehler bei Export aufgetreten, Export wurde abgebrochen", "TORTERIO.RKV.RKVImport.doImport", Nothing, MsgTypes.Error, False, Nothing)
                                stepFailed = True

                            End If
                        End If


                        ' Runs regardless of earlier errors and logs the state reached. The date
                        ' and time are formatted here as an eight-digit date and a six-digit time,
                        ' and each export layout's entries get the same pair.
                        saveLog(acDoc, ResultObjects, RKVSettings, GewerkItems, SaveToDB, RKVViewExport, _
                                exportLayouts, Now.ToString("yyyyMMdd"), Now.ToString("HHmmss"))

                        ' Bei Webdefinition die Exportdaten packen und übertragen
                        If Not stepFailed AndAlso RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" AndAlso (SaveToDB OrElse RKVViewExport) Then

                            ' Web packaging needs the writing or export flag. The temporary folder
                            ' under the add-in directory is passed to CleanTmpDir first, and its
                            ' RKVView subfolder receives the copied export files.
                            Dim tmpExpDir As String = Path.Combine(My.Application.Info.DirectoryPath, "tempExp")
                            RKVGeomLib.CleanTmpDir(tmpExpDir)
                            Dim rkvViewDir As String = Path.Combine(tmpExpDir, "RKVView")
                            If Not Directory.Exists(rkvViewDir) Then Directory.CreateDirectory(rkvViewDir)

                            ' Each in-memory table is created empty when it was never filled, so
                            ' every schema and data XML pair exists in the archive even for
                            ' geometry kinds the drawing lacks.
                            If RKVGeomLib.inMemoryTableAreas Is Nothing Then RKVGeomLib.inMemoryTableAreas = RKVGeomLib.InMemoryCreateTable_T_ITEMS_AREAS()
                            RKVGeomLib.inMemoryTableAreas.WriteXmlSchema(Path.Combine(tmpExpDir, "T_ITEMS_AREA_Schema.xml"))
                            RKVGeomLib.inMemoryTableAreas.WriteXml(Path.Combine(tmpExpDir, "T_ITEMS_AREA.xml"))

                            If RKVGeomLib.inMemoryTablePoint Is Nothing Then RKVGeomLib.inMemoryTablePoint = RKVGeomLib.InMemoryCreateTable_T_ITEMS_Point()
                            RKVGeomLib.inMemoryTablePoint.WriteXmlSchema(Path.Combine(tmpExpDir, "T_ITEMS_POINT_Schema.xml"))
                            RKVGeomLib.inMemoryTablePoint.WriteXml(Path.Combine(tmpExpDir, "T_ITEMS_POINT.xml"))

                            If RKVGeomLib.inMemoryTableLine Is Nothing Then RKVGeomLib.inMemoryTableLine = RKVGeomLib.InMemoryCreateTable_T_ITEMS_Line()
                            RKVGeomLib.inMemoryTableLine.WriteXmlSchema(Path.Combine(tmpExpDir, "T_ITEMS_LINE_Schema.xml"))
                            RKVGeomLib.inMemoryTableLine.WriteXml(Path.Combine(tmpExpDir, "T_ITEMS_LINE.xml"))

                            If RKVGeomLib.inMemoryTableGeom Is Nothing Then RKVGeomLib.inMemoryTableGeom = RKVGeomLib.InMemoryCreateTable_T_ITEMS_Geom()
                            RKVGeomLib.inMemoryTableGeom.WriteXmlSchema(Path.Combine(tmpExpDir, "T_ITEMS_GEOM_Schema.xml"))
                            RKVGeomLib.inMemoryTableGeom.WriteXml(Path.Combine(tmpExpDir, "T_ITEMS_GEOM.xml"))

                            If RKVGeomLib.inMemoryTableDrawingRef Is Nothing Then RKVGeomLib.inMemoryTableDrawingRef = RKVGeomLib.InMemoryCreateTable_T_ITEMS_DrawingRef()
                            RKVGeomLib.inMemoryTableDrawingRef.WriteXmlSchema(Path.Combine(tmpExpDir, "T_ITEMS_DRAWING_REF_Schema.xml"))
                            RKVGeomLib.inMemoryTableDrawingRef.WriteXml(Path.Combine(tmpExpDir, "T_ITEMS_DRAWING_REF.xml"))

                            ' The transfer log table is used as it is, with no empty fallback. It
                            ' has to exist and hold at least one row here, since its first row
                            ' supplies the DWF name; otherwise the outer Catch reports the
                            ' drawing.
                            RKVGeomLib.inMemoryTableUebernahme_LOG.WriteXmlSchema(Path.Combine(tmpExpDir, "T_UEBERNAHME_LOG_Schema.xml"))
                            RKVGeomLib.inMemoryTableUebernahme_LOG.WriteXml(Path.Combine(tmpExpDir, "T_UEBERNAHME_LOG.xml"))

                            ' Exportdateien zur Zeichnung in den RKVView Ordner kopieren
                            Dim dwfName As String = RKVGeomLib.inMemoryTableUebernahme_LOG.Rows(0)("DWF_Name").ToString
                            If dwfName Is String.Empty Then dwfName = Path.GetFileName(acDoc.Name)
                            ' This base name, without extension, is the prefix that export files
                            ' must start with to be copied.
                            Dim dwfBaseName As String = Path.GetFileNameWithoutExtension(dwfName)

                            ' Every file in the configured export output folder is tested. It is
                            ' copied when its name without extension starts with dwfBaseName or
                            ' with the DWF name of any log row, compared upper-cased. Example:
                            ' base "EG01" copies "EG01.dwf" and "EG01_R101.xml" but not
                            ' "OG01.dwf". A target that already exists is left untouched and
                            ' reported as info.
                            For Each expFile As String In Directory.GetFiles(RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory)
                                Dim copyFile As Boolean = False
                                If Path.GetFileNameWithoutExtension(expFile).ToUpper Like dwfBaseName.ToUpper & "*" Then copyFile = True

                                For Each logRow As System.Data.DataRow In RKVGeomLib.inMemoryTableUebernahme_LOG.Rows
                                    If logRow("DWF_Name").ToString <> String.Empty AndAlso Path.GetFileNameWithoutExtension(expFile).ToUpper Like logRow("DWF_NAME").ToString.ToUpper & "*" Then copyFile = True
                                Next

                                If copyFile Then
                                    Dim targetFile As String = Path.Combine(rkvViewDir, Path.GetFileName(expFile))
                                    If Not File.Exists(targetFile) Then
                                        File.Copy(expFile, targetFile)
                                    Else
                                        MessageAdd("Datei schon vorhanden. (" & expFile & ")", "FImportExportDB-->Export", Nothing, MsgTypes.Info, False, Nothing)
                                    End If
                                End If
                            Next

                            ' Exportinfo schreiben
                            Dim expInfo As New TORTERIO.ExportInfo
                            ' The export info records the drawing's folder and file name with an
                            ' empty DWF path, and is written as Exportinfo.xml at the root of the
                            ' temporary folder so it ends up in the archive.
                            expInfo.CustomerDWFPath = ""
                            expInfo.CustomerDWGPath = Path.GetDirectoryName(acDoc.Name)
                            expInfo.DWGFilesRel = Path.GetFileName(acDoc.Name)
                            Dim expInfoFile As String = Path.Combine(tmpExpDir, "Exportinfo.xml")
                            Dim serializer As New XmlSerializer(GetType(TORTERIO.ExportInfo), New XmlRootAttribute())
                            Dim writer As New StreamWriter(expInfoFile)
                            serializer.Serialize(writer, expInfo)
                            writer.Flush()
                            writer.Close()

                            ' Packen und übertragen
                            Dim dwgFullName As String = acDoc.Name
                            ' The whole temporary folder, including RKVView and Exportinfo.xml, is
                            ' zipped to a file beside the drawing with its base name and the
                            ' extension .RKVExp, so "Plans\EG01.dwg" gives "Plans\EG01.RKVExp",
                            ' which is then posted.
                            Dim zip As New ZipFile()
                            zip.AddDirectory(tmpExpDir)
                            Dim zipFileName As String = Path.Combine(Path.GetDirectoryName(dwgFullName), Path.GetFileNameWithoutExtension(dwgFullName) & ".RKVExp")
                            Using zip
                                zip.Save(zipFileName)
                            End Using
                            ' UploadRKVExport is an Async Sub, so this call returns when the
                            ' upload reaches its first Await and the loop goes on with the next
                            ' drawing while the transfer runs; its outcome is not reported back
                            ' here.
                            UploadRKVExport(zipFileName)
                        End If

                        Try
                            ' Restores the layout that was active when doImport started; failures
                            ' are ignored so they cannot turn a finished drawing into an error.
                            If activeLayoutName <> String.Empty Then

                                If LayoutManager.Current.CurrentLayout.ToUpper <> activeLayoutName.ToUpper Then
                                    LayoutManager.Current.CurrentLayout = activeLayoutName
                                End If
                            End If
                        Catch ex As Exception

                        End Try

                    End If

                Catch ex As Exception
                    ' Any unhandled exception in this drawing's steps, such as a failed CInt on an
                    ' extra-function ID or an empty transfer log, ends up here and is reported
                    ' with the drawing entry.
                    MessageAdd("Fehler bei Zugriff auf Zeichnung '" & sDwgName & "'", "TORTERIO.RKV.RKVImport.doImport", ex, MsgTypes.Error, False, Nothing)

                Finally


                    ' The lock is released before finalizeDwgAfterHandling runs. The flag
                    ' passed in that call is True only for drawings the loop opened from a path.
                    If Not lock Is Nothing Then

                        lock.Dispose()
                        lock = Nothing

                    End If

                    '##########################################################################################################################################
                    '14. Work DWG schließen
                    '15. Export DWG schließen
                    ' Zeichnung schliessen (Oder andere Operationen mit Zeichnungsobjekt
                    '##########################################################################################################################################
                    RKVGeomLib.finalizeDwgAfterHandling(acDoc, sDwgName.ToUpper <> ImportSynonym_CurrentDwg, RKVSettings)
                End Try

            Next

        Else
            ' Reached only for a missing or empty collection; the xref cleanup below still runs in
            ' that case.
            MessageAdd("Keine Zeichnungen für Import übergeben", "TORTERIO.RKV.RKVImport.doImport", Nothing, MsgTypes.Error, False, Nothing)
        End If

        ' Verbindungen zu xrefdbs beenden
        RKVConfigDb.CloseAllXrefTrAct()

        RKVConfigDb.XrefDbs = Nothing
    End Sub

    ''' <summary>
    ''' holt die BlockReferences des Exportmarkierungsblockes
    ''' </summary>
    ''' <param name="AcadDoc"></param>
    ''' <param name="DwfMarkBlockName">Name des Exportmarkierungsblockes - kann auch * enthalten</param>
    ''' <param name="DwfMarkBlockLayerName">Name des Layers in welchen die Blöcke eingefügt sind - kann auch * enthalten</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function getKonfigBlocks(ByRef AcadDoc As Document, _
                                           ByVal DwfMarkBlockName As String, _
                                           ByVal DwfMarkBlockLayerName As String) As List(Of BlockReference)

        ' Returns the block references found by a selection on block name and layer, both allowing
        ' wildcards. Nothing comes back when the document is missing, the block name is empty, or
        ' the outer setup fails; an empty list when nothing is selected. Errors inside the search
        ' are reported and the list gathered so far is returned.
        If Not AcadDoc Is Nothing AndAlso Not DwfMarkBlockName Is Nothing AndAlso DwfMarkBlockName.Length > 0 Then
            Dim acTrans As Transaction = Nothing
            Try

                getKonfigBlocks = New List(Of BlockReference)

                Dim layerName As String = ""
                Try
                    acTrans = AcadDoc.TransactionManager.StartTransaction

                    ' Bis zu allen Layern suchen lassen
                    If Not DwfMarkBlockLayerName Is Nothing AndAlso DwfMarkBlockLayerName.Trim.Length > 0 Then
                        layerName = DwfMarkBlockLayerName.Trim
                    Else
                        layerName = "*"
                    End If

                    Dim AcSelSet As SelectionSet
                    AcSelSet = TORTERIOAcTools.getSelectionSet_ByBlockNames(AcadDoc.Editor, DwfMarkBlockName.Trim, layerName, False, False, "")

                    If (AcSelSet IsNot Nothing) AndAlso (AcSelSet.Count > 0) Then

                        Dim i As Integer
                        ' GetObjectIds is called on each pass and indexed by i, so the i-th
                        ' selected object is opened for reading and added to the list. It is
                        ' opened outside the transaction and stays open until the caller disposes it.
                        For i = 0 To AcSelSet.Count - 1
                            Dim blr As BlockReference = AcSelSet.GetObjectIds(i).Open(OpenMode.ForRead)
                            getKonfigBlocks.Add(blr)
                        Next i

                    End If
                Catch ex As Exception
                    MessageAdd("Fehler bei Konfigurationsblock-Suche", "TORTERIO.RKV.RKVImport.getKonfigBlocks", ex, MsgTypes.Error, False, Nothing)

                Finally
                    If Not acTrans Is Nothing Then
                        acTrans.Dispose()
                        acTrans = Nothing
                    End If
                End Try
            Catch ex As Exception
                ' When the outer Try fails, Nothing is returned instead of a partial list.
                If Not acTrans Is Nothing Then acTrans.Dispose()
                getKonfigBlocks = Nothing
            End Try

        Else
            getKonfigBlocks = Nothing
        End If

    End Function

    ''' <summary>
    ''' übergib ein Bereichsobjekt (IDArea und zoome darauf)
    ''' </summary>
    ''' <param name="AcadDoc"></param>
    ''' <param name="RaumGewerkItem"></param>
    ''' <param name="ConfigItem"></param>
    ''' <param name="LayoutName"></param>
    ''' <param name="PlotToDevice"></param>
    ''' <param name="PlotFileExtension"></param>
    ''' <param name="ZoomFaktor"></param>
    ''' <param name="ZoomScaleType"></param>
    ''' <param name="MarkerCreate"></param>
    ''' <param name="MarkerBlockName"></param>
    ''' <param name="MarkerLayerName"></param>
    ''' <param name="MarkerBlScale"></param>
    ''' <remarks></remarks>
    Public Shared Sub doRaumPlot(ByRef AcadDoc As Document, _
                                 ByRef RaumGewerkItem As RKVGewerkItem, _
                                 ByVal ConfigItem As RKVConfigItem, _
                                 ByVal LayoutName As String, _
                                 ByVal PlotToDevice As Boolean, _
                                 ByVal PlotFileExtension As String, _
                                 ByVal ZoomFaktor As Double, _
                                 ByVal ZoomScaleType As String, _
                                 ByVal MarkerCreate As Boolean, _
                                 ByVal MarkerBlockName As String, _
                                 ByVal MarkerLayerName As String, _
                                 ByVal MarkerBlScale As Double, _
                                 ByVal ZoomToOption As Integer, _
                                 ByRef RKVSettings As RKVSettings, _
                                 ByRef RaumFilter As Boolean, _
                                 ByRef RaumFilterStart As String, _
                                 ByRef RaumFilterEnd As String)

        ' Plots every area result of one room trade. The trade item is wrapped in a one-element
        ' list for getResultGeomObjects, labels and invalid IDs are skipped, and each remaining
        ' result goes to doPlot. It needs a document, a non-blank layout name, the trade and
        ' configuration items and a positive zoom factor; otherwise only an error message is
        ' written. Preparation is done for LayoutName, and the first failed plot stops the loop.
        If Not AcadDoc Is Nothing AndAlso LayoutName.Trim.Length > 0 AndAlso Not RaumGewerkItem Is Nothing AndAlso _
            Not ConfigItem Is Nothing AndAlso ZoomFaktor > 0 Then

            Dim lock As DocumentLock = Nothing

            ' Spacial Variante direkt holen
            Dim AttTransList As Collection = RKVConfigDb.getAttTranslateStrings()

            Dim stepFailed As Boolean = False

            If Not AcadDoc Is Nothing Then lock = AcadDoc.LockDocument()
            ' Same gating as in doImport: a missing lock or a failed preparation step prevents
            ' result collection and plotting.
            If Not stepFailed Then stepFailed = lock Is Nothing

            '01. DWG vorbereiten (Geht nur im Modelspace?!?, Layout protokollieren; Model is current und nur eine Viewport aktiv??)
            If Not stepFailed Then stepFailed = Not RKVGeomLib.prepareDwgForHandling(AcadDoc, LayoutName)

            ' 02 Prüfen ob die registered Applications vorhanden sind
            If stepFailed = False Then stepFailed = Not RKVGeomLib.registerEedAppNames(AcadDoc)


            ' 10 Bereich Rechteck mit
            ' RKV ID mitzeichnen
            ' ObjekteZuordnen
            '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            Dim ResultObjects As List(Of RKVResultObj) = Nothing

            ' RaumItem in einen Geworkliste konvertieren
            Dim GewerkItems As New List(Of RKVGewerkItem)
            ' The single room trade becomes the whole trade list, so only its objects are
            ' collected; ID errors are not drawn and no check items are passed.
            GewerkItems.Add(RaumGewerkItem)

            If Not GewerkItems Is Nothing AndAlso GewerkItems.Count > 0 Then

                If Not stepFailed Then stepFailed = Not RKVGeomLib.getResultGeomObjects(AcadDoc, _
                                                                             GewerkItems, _
                                                                             ConfigItem.ConfigID, _
                                                                             False, _
                                                                             Nothing, _
                                                                             AttTransList, _
                                                                             ResultObjects, _
                                                                             RKVSettings)


                ' An empty result turns into the error flag, so no plot starts and BACKGROUNDPLOT
                ' is left as it was.
                If Not stepFailed Then stepFailed = ResultObjects Is Nothing OrElse ResultObjects.Count <= 0

            End If

            If Not stepFailed Then

                ' BACKGROUNDPLOT 0 makes each plot run in the foreground, so it completes within
                ' its doPlot call; the previous value is read first so it can be restored.
                Dim oldBackgroundPlot As Integer = CInt(AcadVersionSpecific.getAcadDocCOM(AcadDoc, True).GetVariable("BACKGROUNDPLOT"))
                AcadVersionSpecific.getAcadDocCOM(AcadDoc, True).SetVariable("BACKGROUNDPLOT", 0)

                For Each myResObj As RKVResultObj In ResultObjects

                    ' Bei Beschriftungen FEHLER
                    If myResObj.GetType.Equals(GetType(RKVResultLabel)) Then
                        Continue For
                    End If

                    If myResObj.IDisOK() Then

                        Dim bplot As Boolean = True
                        If RaumFilter Then
                            ' The room filter compares ID strings, inclusive at both ends, not
                            ' numbers. With start "100" and end "200", "150" and also "1500" pass,
                            ' while "99" fails because "9" sorts after "2".
                            bplot = myResObj.pIDResultValue >= RaumFilterStart AndAlso myResObj.pIDResultValue <= RaumFilterEnd
                        End If

                        If bplot Then stepFailed = Not doPlot(AcadDoc, myResObj, RaumGewerkItem, ConfigItem, AttTransList, _
                                  PlotToDevice, PlotFileExtension, ZoomFaktor, ZoomScaleType, _
                                  MarkerCreate, MarkerBlockName, MarkerLayerName, MarkerBlScale, ZoomToOption)

                        ' The loop stops at the first failed plot; results left out by the filter
                        ' do not count as failures.
                        If stepFailed Then Exit For
                    End If
                Next

                If stepFailed Then
                    MessageAdd("Fehler bei Plotausgabe aufgetreten, Funktion abgebrochen", "TORTERIO.RKV.RKVImport.doRaumPlot", Nothing, MsgTypes.Error, False, Nothing)
                End If

                ' Restoring only a non-zero value is enough, because zero is what the loop already
                ' set; the Integer converts to True when non-zero.
                If oldBackgroundPlot Then
                    AcadVersionSpecific.getAcadDocCOM(AcadDoc, True).SetVariable("BACKGROUNDPLOT", oldBackgroundPlot)
                End If

            End If
            If Not lock Is Nothing Then lock.Dispose()

        Else
            MessageAdd("Umzureichende Parameter für Raumplot, Funktion abgebrochen", "TORTERIO.RKV.RKVImport.doRaumPlot", Nothing, MsgTypes.Error, False, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Führt einen Plot aus nach vorheriger Anpassung der Area
    ''' </summary>
    ''' <param name="AcadDoc"></param>
    ''' <param name="ResObj"></param>
    ''' <param name="RaumGewerkItem"></param>
    ''' <param name="ConfigItem"></param>
    ''' <param name="PlotToDevice"></param>
    ''' <param name="PlotFileExtension"></param>
    ''' <param name="ZoomFaktor"></param>
    ''' <param name="ZoomScaleType"></param>
    ''' <param name="MarkerCreate"></param>
    ''' <param name="MarkerBlockName"></param>
    ''' <param name="MarkerLayerName"></param>
    ''' <param name="MarkerBlScale"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Shared Function doPlot(ByRef AcadDoc As Document, _
                                   ByRef ResObj As RKVResultObj, _
                                   ByRef RaumGewerkItem As RKVGewerkItem, _
                                   ByVal ConfigItem As RKVConfigItem, _
                                   ByRef AttTransList As Collection, _
                                   ByVal PlotToDevice As Boolean, _
                                   ByVal PlotFileExtension As String, _
                                   ByVal ZoomFaktor As Double, _
                                   ByVal ZoomScaleType As String, _
                                   ByVal MarkerCreate As Boolean, _
                                   ByVal MarkerBlockName As String, _
                                   ByVal MarkerLayerName As String, _
                                   ByVal MarkerBlScale As Double, _
                                   ByVal ZoomToOption As Integer) As Boolean


        ' Plots one area result in four stages, each only while retVal is True. First an optional
        ' marker block goes at the centre of the area's extents. Next the area label's attribute
        ' values are copied into block attributes on the current layout. Then the model-space view
        ' is zoomed onto the area, and finally it is plotted to the device or to a file named
        ' after the drawing and ID. The Finally erases a committed marker again, and the result is
        ' True only if every stage succeeded.
        Dim retVal As Boolean = True

        ' Für aktuelle ResultFläche
        Dim acadDocCOM As Autodesk.AutoCAD.Interop.AcadDocument = AcadVersionSpecific.getAcadDocCOM(AcadDoc, True)

        Dim acTrans As Transaction = Nothing
        ' Stays an invalid ObjectId unless a marker was committed; the Finally uses IsValid to
        ' decide whether there is a marker to erase.
        Dim MarkerResObjId As New ObjectId
        Try

            ' Extents are taken before any transaction exists, and the same extents drive both the
            ' marker position and the window zoom.
            Dim myExt As Extents3d = ResObj.getExtents(acTrans, False)

            ' 01 ResultObj Rauminfos mit Marker kennzeichnen
            ' -> Marker erzeugen und Layer erzeugen
            If MarkerCreate Then
                ' A marker needs a non-blank block name and a positive scale; the ElseIf branches
                ' report a missing name or scale and stop the plot.
                If MarkerBlockName.Trim.Length > 0 AndAlso MarkerBlScale > 0 Then

                    acTrans = AcadDoc.TransactionManager.StartTransaction()

                    ' The marker point is the middle of the extents at Z 0; extents (0,0)-(10,4)
                    ' give (5,2,0).
                    Dim myPoint As Point3d = New Point3d((myExt.MinPoint.X + myExt.MaxPoint.X) / 2, _
                                                         (myExt.MinPoint.Y + myExt.MaxPoint.Y) / 2, 0)

                    ' The marker layer is requested with colour index 7. The inserted block is
                    ' then forced to ByLayer linetype, colour 256 and ByLayer lineweight, so it
                    ' takes the layer's appearance.
                    Dim myLayerObid As ObjectId = TORTERIOAcTools.createLayer(acTrans, AcadDoc.Database, MarkerLayerName, 7, -1, 0, "", True, True, 0)
                    Dim myMsBlock As BlockTableRecord = TORTERIOAcTools.getModelSpace(acTrans, AcadDoc.Database, OpenMode.ForWrite)
                    Dim myScale As Scale3d = New Scale3d(MarkerBlScale, MarkerBlScale, MarkerBlScale)

                    Dim MarkerBlRefObjId As ObjectId = TORTERIOAcTools.BlockRefInsert(acTrans, AcadDoc, myMsBlock, MarkerBlockName, myPoint, myLayerObid, myScale, 0, True, MsgTypes.Error)
                    ' Only a valid insert is committed and its ID kept for erasing. On failure the
                    ' transaction is disposed uncommitted, so nothing is added to the drawing.
                    If MarkerBlRefObjId.IsValid Then
                        Dim myBlr As BlockReference = TORTERIOAcTools.getObjectByObjectID(acTrans, MarkerBlRefObjId, OpenMode.ForWrite)
                        myBlr.Linetype = "byLayer"
                        myBlr.ColorIndex = 256
                        myBlr.LineWeight = LineWeight.ByLayer

                        MarkerResObjId = MarkerBlRefObjId
                        acTrans.Commit()
                    Else
                        MessageAdd("Fehler bei Einfügen des Markierungsblocks aufgetreten" & vbCrLf & _
                                   "Blockname: " & MarkerBlockName, "TORTERIO.RKV.RKVImport.doPlot", Nothing, MsgTypes.Error, False, Nothing)
                        retVal = False

                    End If
                    acTrans.Dispose()
                    acTrans = Nothing

                ElseIf MarkerBlockName.Trim.Length = 0 Then
                    MessageAdd("Kein Blockname für Markierung angegeben", "TORTERIO.RKV.RKVImport.doPlot", Nothing, MsgTypes.Error, False, Nothing)
                    retVal = False

                ElseIf MarkerBlScale <= 0 Then
                    MessageAdd("Kein Blockname für Markierung angegeben", "TORTERIO.RKV.RKVImport.doPlot", Nothing, MsgTypes.Error, False, Nothing)
                    retVal = False

                End If
            End If

            ' Aktualisieren der AreaAttribute für die Ausgabesituation -> für die RKVResultArea Label-Attributsinformation übertragen
            If retVal Then
                ' Only the exact type RKVResultArea is supported; any other result type stops the
                ' plot with an error.
                If ResObj.GetType.Equals(GetType(RKVResultArea)) Then
                    Dim myResArea As RKVResultArea = ResObj

                    ' IDisOK guards the use of the first label object, pLabelObjs(0); when it is
                    ' False the message reports the area's handle in hex.
                    If myResArea.IDisOK() Then
                        acTrans = AcadDoc.TransactionManager.StartTransaction()

                        Dim mySourceEnt As Entity = TORTERIOAcTools.getObjectByObjectID(acTrans, myResArea.pLabelObjs(0).pOrigEntID, OpenMode.ForRead)

                        ' Aktuelles Layout holen
                        Dim aktLayout As Layout = TORTERIOAcTools.getObjectByObjectID(acTrans, Autodesk.AutoCAD.DatabaseServices.LayoutManager.Current.GetLayoutId(LayoutManager.Current.CurrentLayout), OpenMode.ForRead)

                        ' Aktuelle BlockTableRec für BLATT holen
                        Dim layoutSpace As BlockTableRecord = TORTERIOAcTools.getObjectByObjectID(acTrans, aktLayout.BlockTableRecordId, OpenMode.ForRead)

                        ' Each attribute of every non-erased block reference on the current
                        ' layout's sheet is opened for writing. Its tag, upper-cased, is compared
                        ' with the original and translated names of the label attributes, which
                        ' are fetched again for each attribute, and the first match sets the text.
                        ' Example: tag "Raumnr" gets the value of a label attribute translated as
                        ' "RAUMNR"; tags without a match keep their text.
                        For Each targetItemId As ObjectId In layoutSpace
                            If targetItemId.IsValid AndAlso Not targetItemId.IsErased Then
                                Dim myent As DBObject = TORTERIOAcTools.getObjectByObjectID(acTrans, targetItemId, OpenMode.ForRead)

                                If TypeOf myent Is BlockReference Then
                                    Dim blrItem As BlockReference = CType(myent, BlockReference)
                                    If Not blrItem.AttributeCollection Is Nothing AndAlso blrItem.AttributeCollection.Count > 0 Then
                                        For Each attId As ObjectId In blrItem.AttributeCollection

                                            Dim attref As AttributeReference = TORTERIOAcTools.getObjectByObjectID(acTrans, attId, OpenMode.ForWrite)
                                            Dim attTag As String = attref.Tag.ToUpper

                                            For Each myResAtt As RKVResultAttItem In myResArea.pLabelObjs(0).getAttributes(acTrans, AttTransList)

                                                If myResAtt.pNameOrig.ToUpper = attTag _
                                                OrElse myResAtt.pNameTranslated.ToUpper = attTag Then
                                                    attref.TextString = myResAtt.pValue
                                                    Exit For
                                                End If

                                            Next

                                        Next
                                    End If
                                End If
                            End If
                        Next

                        ' One commit covers all attribute changes for this area before the zoom
                        ' and plot read the layout.
                        acTrans.Commit()
                        acTrans.Dispose()
                        acTrans = Nothing


                    Else
                        MessageAdd("Aktuelles Flächenelement enthält keine Attributsinformation (kein Label gefunden), Handle=&h" & Hex(myResArea.pOrigEntID.Handle.Value) _
                                    , "TORTERIO.RKV.RKVImport.doPlot", Nothing, MsgTypes.Error, False, Nothing)
                        retVal = False
                    End If

                Else
                    MessageAdd("Plotfunktion nur für Flächenelemente unterstützt, aktueller Elementtyp = '" & ResObj.GetType.Name & "'", "TORTERIO.RKV.RKVImport.doPlot", Nothing, MsgTypes.Error, False, Nothing)
                    retVal = False
                End If
            End If

            ' Vorbereiten der Zeichnung 
            ' Im Layout (ohne MS Darstellung)
            ' Und mit Ausschnitt auf jeweilige Fläche (ohne MS Darstellung)
            If retVal Then
                ' ZoomToOption 0 zooms to the area's extents, 1 to the drawing extents, and 2
                ' leaves the view untouched. Any other value skips the zoom but still applies the
                ' scale factor. The zoom acts in model space of the active viewport, so MSpace is
                ' set first.
                If ZoomToOption <> 2 Then
                    acadDocCOM.MSpace = True
                    Select Case ZoomToOption
                        Case 0
                            acadDocCOM.Application.ZoomWindow(myExt.MinPoint.ToArray, myExt.MaxPoint.ToArray)
                        Case 1
                            acadDocCOM.Application.ZoomExtents()
                    End Select

                    ' ZoomScaleType "X" scales relative to the current view and "XP" relative to
                    ' paper-space units; other values leave the scale unchanged. A factor of 0.9
                    ' with "X" shows the area with a small margin around it.
                    If ZoomScaleType.ToUpper = "X" Then
                        acadDocCOM.Application.ZoomScaled(ZoomFaktor, AcadInteropCommon.AcZoomScaleType.acZoomScaledRelative)
                    ElseIf ZoomScaleType.ToUpper = "XP" Then
                        acadDocCOM.Application.ZoomScaled(ZoomFaktor, AcadInteropCommon.AcZoomScaleType.acZoomScaledRelativePSpace)
                    End If
                    ' Regenerating all viewports lets the layout show the new view before it is
                    ' plotted.
                    acadDocCOM.Regen(AcadInteropCommon.AcRegenType.acAllViewports)
                End If
                ' Returning to paper space leaves the layout, not the viewport, active for the
                ' plot.
                If acadDocCOM.MSpace = True Then
                    acadDocCOM.MSpace = False
                End If
            End If

            ' 02 Wenn Plot in Prozess dann Bilddatei machen
            ' Wenn Plot file dann einfach Plot
            ' Bei fileausgabe: idobjekt in Dateiläufnamen, bei Plotterausgabe: Idobjekt in Layoutnamen
            If retVal Then
                ' Plotausgabedevice holen
                Dim oldPlotToFilePath As String = acadDocCOM.Application.Preferences.Output.DefaultPlotToFilePath
                '' Output Verzeichnis der Zeichnung auslesen
                Dim dwgFolder As String = My.Computer.FileSystem.GetParentPath((AcadDoc.Name))
                ' The drawing's file name without extension names the output. The plot-to-file
                ' default folder is switched to the drawing's folder and set back at the end of
                ' this stage.
                Dim myPlotFilename = IO.Path.GetFileNameWithoutExtension(AcadDoc.Name)
                ' Plot to file Pfad auf den Ordner der Zeichnung setzen
                acadDocCOM.Application.Preferences.Output.DefaultPlotToFilePath = dwgFolder
                ' Wenn User als Plotdevice an Plotter wählt
                If PlotToDevice = True Then
                    ' Device plots carry the ID in the layout name instead of a file name. Layout
                    ' "A3" of drawing "EG01.dwg" with ID "R101" is renamed to
                    ' "A3-EG01.R101.JPG.png" while plotting, and the Finally restores the old name
                    ' even when the plot throws.
                    Dim oldLayoutName As String = acadDocCOM.ActiveLayout.Name
                    Try

                        ' Layoutname um Dateiname und ID erweitern
                        acadDocCOM.ActiveLayout.Name = acadDocCOM.ActiveLayout.Name() & "-" & myPlotFilename & "." & ResObj.pIDResultValue.Trim & ".JPG.png"
                        retVal = acadDocCOM.Plot.PlotToDevice()

                    Catch ex As Exception
                        MessageAdd("Fehler bei Plotausgabe zu PlotDevice (" & ResObj.pIDResultValue & ")" _
                                   , "TORTERIO.RKV.RKVImport.doPlot", ex, MsgTypes.Error, False, Nothing)
                        retVal = False
                    Finally

                        acadDocCOM.ActiveLayout.Name = oldLayoutName

                    End Try

                Else ' Wenn User als Plotdevice eine Datei wählt
                    Try

                        ' PlotFileExtension is appended as given, so it must include its dot:
                        ' drawing "EG01.dwg", ID "R101" and ".pdf" give EG01_R101.pdf in the
                        ' drawing's folder. QuietErrorMode keeps plot errors from raising dialogs
                        ' during the loop.
                        myPlotFilename = My.Computer.FileSystem.CombinePath(dwgFolder, myPlotFilename & "_" & ResObj.pIDResultValue.Trim & PlotFileExtension)
                        acadDocCOM.Plot.QuietErrorMode = True

                        retVal = acadDocCOM.Plot.PlotToFile(myPlotFilename)

                    Catch ex As Exception
                        MessageAdd("Fehler bei Plotfileausgabe zu PlotDatei (" & ResObj.pIDResultValue & ")" _
                                   , "TORTERIO.RKV.RKVImport.doPlot", ex, MsgTypes.Error, False, Nothing)
                        retVal = False
                    End Try

                End If
                ' The user's plot-to-file default path is put back after either kind of plot.
                acadDocCOM.Application.Preferences.Output.DefaultPlotToFilePath = oldPlotToFilePath
            End If


        Catch ex As Exception
            ' Unexpected errors, such as a missing label object, are reported with the ID and make
            ' the result False; a committed marker is still removed in the Finally.
            MessageAdd("Unbekannter Fehler in PlotFunktion aufgetreten (" & ResObj.pIDResultValue & ")" _
                                   , "TORTERIO.RKV.RKVImport.doPlot", ex, MsgTypes.Error, False, Nothing)
            retVal = False
        Finally

            ' Markierung löschen machen
            If MarkerResObjId.IsValid Then
                ' The marker is erased in a new transaction unless one is still open from a failed
                ' stage, and that transaction is committed here in either case.
                If acTrans Is Nothing Then
                    acTrans = AcadDoc.TransactionManager.StartTransaction
                End If
                Dim markerBlRef As Entity = TORTERIOAcTools.getObjectByObjectID(acTrans, MarkerResObjId, OpenMode.ForWrite)
                markerBlRef.Erase()
                acTrans.Commit()
            End If

            If Not acTrans Is Nothing Then
                acTrans.Dispose()
                acTrans = Nothing
            End If
        End Try

        doPlot = retVal
    End Function


    ''' <summary>
    ''' Trägt die DB Enddaten ein zum löschen
    ''' </summary>
    ''' <param name="AcadDoc"></param>
    ''' <param name="GewerkItems"></param>
    ''' <param name="settings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function setDbEndDatesTemp(ByRef AcadDoc As Document, _
                                         ByRef GewerkItems As List(Of RKVGewerkItem), _
                                         ByVal settings As RKVSettings) As Boolean
        ' Passes the drawing's file name, the trades and the geometry-table flag chosen in
        ' doImport to RKVConfigDb.setEndDatesTEMP; doImport calls it before saveGeomToDB and skips
        ' it in web mode.
        Return RKVConfigDb.setEndDatesTEMP(TORTERIOAcTools.getAcadDocFileName(AcadDoc), GewerkItems, settings.RKVConfig_WriteGeometrytable)
    End Function


    ''' <summary>
    ''' Counterpart run after saveGeomToDB with the same file name, trades and geometry-table flag;
    ''' doImport reaches it only when both earlier database steps returned True.
    ''' </summary>
    Public Shared Function setDbEndDatesUpdate(ByRef AcadDoc As Document, _
                                         ByRef GewerkItems As List(Of RKVGewerkItem), _
                                         ByVal settings As RKVSettings) As Boolean
        Return RKVConfigDb.setEndDatesUpdate(TORTERIOAcTools.getAcadDocFileName(AcadDoc), GewerkItems, settings.RKVConfig_WriteGeometrytable)
    End Function


    ''' <summary>
    ''' Importiert die Geometrie in die DB
    ''' </summary>
    ''' <param name="AcadDoc"></param>
    ''' <param name="AttTransColl"></param>
    ''' <param name="ResultObjects"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function saveGeomToDB(ByRef AcadDoc As Document, _
                                        ByRef AttTransColl As Collection, _
                                        ByRef ResultObjects As List(Of RKVResultObj),
                                         ByRef RKVSettings As RKVSettings) As Boolean
        ' Delegates to RKVGeomLib.saveGeomToDB, whose result replaces the first assignment. The
        ' settings carry RKVConfig_WriteGeometrytable as decided per drawing in doImport.
        saveGeomToDB = False

        saveGeomToDB = RKVGeomLib.saveGeomToDB(AcadDoc, AttTransColl, ResultObjects, RKVSettings)
    End Function


    ''' <summary>
    ''' Schreibt für alle Layouts den Log
    ''' </summary>
    ''' <param name="AcadDoc"></param>
    ''' <param name="ResultObjects"></param>
    ''' <param name="RKVSettings"></param>
    ''' <param name="GewerkItems"></param>
    ''' <param name="doDBExport"></param>
    ''' <param name="doRKVViewExport"></param>
    ''' <param name="Layouts2Export"></param>
    ''' <param name="LogDate"></param>
    ''' <param name="Logtime"></param>
    ''' <remarks></remarks>
    Public Shared Sub saveLog(ByRef AcadDoc As Document, _
                                   ByRef ResultObjects As List(Of RKVResultObj), _
                                   ByRef RKVSettings As RKVSettings, _
                                   ByRef GewerkItems As List(Of RKVGewerkItem), _
                                   ByVal doDBExport As Boolean, _
                                   ByVal doRKVViewExport As Boolean, _
                                   ByVal Layouts2Export As List(Of TORTERIOLayout), _
                                   ByVal LogDate As String, _
                                   ByVal Logtime As String)

        ' Writes one set of log entries per export layout through RKVGeomLib.saveLog, passing each
        ' layout's name, DWF name, drawing configuration and DWF path. With no layouts nothing is
        ' logged, even if results were saved.
        If Not Layouts2Export Is Nothing AndAlso Layouts2Export.Count > 0 Then

            For Each exportLayout As TORTERIOLayout In Layouts2Export
                RKVGeomLib.saveLog(AcadDoc, ResultObjects, RKVSettings, GewerkItems, doDBExport, doRKVViewExport, _
                                   exportLayout.Layoutname, exportLayout.DWFName, LogDate, Logtime, exportLayout.Drawingconfig, exportLayout.DWFFullPath)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Überträngt die Exportierten Daten auf den Webserver
    ''' </summary>
    ''' <param name="Filename"></param>
    ''' <remarks></remarks>
    Async Public Shared Sub UploadRKVExport(ByVal Filename As String)

        ' Posts the archive as multipart form data to UploadPlanPackage under the configured API
        ' base, with the configured token sent as a Bearer header. The form has a "name" text
        ' field and a "file" part, both carrying the file name, and the whole file is read into
        ' memory first. As an Async Sub it gives callers nothing to wait on; the client is
        ' disposed once the response body has been read.
        Dim myapiEndpoint As String = RKVConfigDb.apiurlBase & "/UploadPlanPackage"
        ' Nobody awaits this Async Sub, so a failure or an error status is reported here.
        Try
            Using client As New System.Net.Http.HttpClient()
                client.DefaultRequestHeaders.Authorization = New System.Net.Http.Headers.AuthenticationHeaderValue("Bearer", RKVConfigDb.apiurltoken)
                Dim content As New System.Net.Http.MultipartFormDataContent()

                ' Machien data in form to send via web request
                content.Add(New System.Net.Http.StringContent(IO.Path.GetFileName(Filename)), "name")
                Dim fileContent As New System.Net.Http.ByteArrayContent(File.ReadAllBytes(Filename))
                fileContent.Headers.ContentType = New System.Net.Http.Headers.MediaTypeHeaderValue("application/octet-stream")
                content.Add(fileContent, "file", IO.Path.GetFileName(Filename))

                ' Send to server
                Dim resp As System.Net.Http.HttpResponseMessage = Await client.PostAsync(myapiEndpoint, content)
                Dim responseText As String = Await resp.Content.ReadAsStringAsync
                If Not resp.IsSuccessStatusCode Then MessageAdd("Fehler beim Hochladen von '" & Filename & "' (" & CInt(resp.StatusCode) & "): " & responseText, "TORTERIO.RKV.RKVImport.UploadRKVExport", Nothing, MsgTypes.Error, True)

            End Using
        Catch ex As Exception
            MessageAdd("Fehler beim Hochladen von '" & Filename & "'", "TORTERIO.RKV.RKVImport.UploadRKVExport", ex, MsgTypes.Error, True)
        End Try

    End Sub

End Class
End Namespace
