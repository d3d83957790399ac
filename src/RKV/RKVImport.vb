Imports Bricscad.ApplicationServices
Imports Bricscad.PlottingServices
Imports Bricscad.Publishing
Imports Teigha.DatabaseServices
Imports Teigha.Geometry
Imports Teigha.BoundaryRepresentation
Imports Teigha
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOAcadConn.AcadVersionSpecific
Imports TORTERIO.TORTERIOAcadConn.TORTERIOAcTools
Imports System.Drawing.Printing
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.IO
Imports Ionic.Zip
Imports System.Xml
Imports System.Net
Imports TORTERIO.TORTERIOTools

Namespace RKV

''' <summary>
''' Imports room and area geometry from drawings, checks their IDs against other drawings, saves the
''' results to the database or packs them for the web service, and plots rooms. All members are
''' Shared.
''' </summary>
Public Class RKVImport

    Public Const ImportSynonym_CurrentDwg As String = "<CURRENT_DWG>"

    ''' <summary>
    ''' returns the existing dwgNames in ResObjs, if they are not for actual gewerk ...
    ''' </summary>
    ''' <param name="ResObjs"></param>
    ''' <param name="ignoreGewerke">semicolon separated list of GewerkIDs, where the check isn't performed</param>
    ''' <returns>nothing if no dwgnames were found</returns>
    ''' <remarks></remarks>
    Private Shared Function GetDwgNames2ResObjs(ByVal ResObjs As List(Of RKVResultObj), ByVal ignoreGewerke As String) As String()

        Dim dwgNames As String = ""
        Dim ignoredGewerke As New Specialized.StringDictionary

        If (ignoreGewerke <> String.Empty) Then
            Dim parts As String() = ignoreGewerke.Split(";".ToCharArray())

            For Each ignoredID In parts
                ' StringDictionary keys ignore case. A repeated key, such as "3;3", is kept once.
                ' An empty entry from a trailing ";" is added as an empty key.
                ignoredGewerke(ignoredID) = ignoredID
            Next
        End If


        Dim logText As String = ""
        If ResObjs IsNot Nothing AndAlso ResObjs.Count > 0 Then
            For Each ResObj As RKVResultObj In ResObjs
                If Not ignoredGewerke.ContainsKey(ResObj.GewerkID.ToString()) Then

                    If ResObj.pIDResultValue.Trim() <> String.Empty Then
                        ' Joining 'X' to END_DATE and comparing the result with 'X' keeps only
                        ' rows whose END_DATE is empty. How a NULL end date behaves depends on the
                        ' join operator the backend supplies. Single quotes in the ID are doubled
                        ' so the ID stays one SQL literal.
                        Dim storedName As Object = RKVConfigDb.RunSkalar("SELECT DWG_NAME FROM " & RKVDataTableNames(4) & " where RKV_ID='" & ResObj.pIDResultValue.Replace("'", "''") & "' AND 'X' " & RKVConfigDb.StringAndOperator & " END_DATE = 'X'")
                        If storedName IsNot Nothing Then
                            Dim dwgName As String = storedName.ToString()
                            If dwgName <> String.Empty Then
                                ' A name that is already in the list, ignoring case, is not added
                                ' again. Names keep their first-seen order.
                                If Not ((";" & dwgNames).ToUpper.Contains(";" & dwgName.ToUpper & ";")) Then
                                    dwgNames = dwgNames & dwgName & ";"
                                End If

                                ' Every hit is logged, even when its drawing name was already
                                ' collected.
                                logText = logText & "ID: '" & ResObj.pIDResultValue & "' Gewerk: " & ResObj.GewerkID & " DWG: " & dwgName & vbNewLine

                            End If
                        End If
                    End If

                End If
            Next
            Try
                ' DoubleIDs.log sits beside the config database file and is replaced on every
                ' call. It is written whenever ResObjs has entries, so a run with no hits leaves
                ' an empty file.
                Dim logFile = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(RKVConfigDb.pRKVConfig_MdbFullFileName), "DoubleIDs.log")
                If System.IO.File.Exists(logFile) Then
                    System.IO.File.Delete(logFile)
                End If
                System.IO.File.WriteAllText(logFile, logText)
            Catch ex As Exception
                'do nothing ... better TryCatch as file could be locked ...
            End Try
        End If
        ' The trailing separator is dropped so Split yields no empty last element: "A.dwg;B.dwg;"
        ' becomes {"A.dwg", "B.dwg"}.
        dwgNames = dwgNames.Trim()
        If dwgNames.EndsWith(";") Then
            dwgNames = dwgNames.Substring(0, dwgNames.Length - 1)
        End If
        If dwgNames <> String.Empty Then
            Return dwgNames.Split(";".ToCharArray())
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' check if the dwgnames are identical, show message if parameter-check filled
    ''' </summary>
    ''' <param name="Olddwgnames">names of other dwgs to check</param>
    ''' <param name="CurdwgName">current dwg path</param>
    ''' <returns>true, if the toleranceCheck was passed</returns>
    ''' <remarks></remarks>
    Private Shared Function DwgNameCheck(ByVal Olddwgnames() As String, ByVal CurdwgName As String) As Boolean


        ' No names means no conflict. A single name equal to the current drawing's full path,
        ' ignoring case, is the drawing's own earlier import.
        If Olddwgnames Is Nothing OrElse Olddwgnames.Length = 0 Then
            Return True
        ElseIf Olddwgnames.Length = 1 AndAlso Olddwgnames(0).ToUpper = CurdwgName.ToUpper Then
            Return True
        Else
            Dim MayContinue As Boolean = False
            ' Only tolerance 1 offers a way to continue. Otherwise the box is OK-only and the
            ' result is False.
            If RKVCurrentSettings.getSharedInstance.RKVConfig_CheckLastPathTolerance = 1 Then MayContinue = True
            If Olddwgnames.Length = 1 AndAlso Olddwgnames(0).ToUpper <> CurdwgName.ToUpper Then
                Dim sMessage As String = "Eine oder mehrere IDs in dieser Zeichnung kommen schon in der Zeichnung '" & Olddwgnames(0) & "' vor. " & vbNewLine & "Bitte kontrollieren Sie ob dies beabsichtigt ist."
                If MayContinue Then sMessage = sMessage & vbNewLine & "Wollen Sie trotzdem fortfahren?"
                Dim result = MsgBox(sMessage, If(MayContinue, MsgBoxStyle.YesNo, MsgBoxStyle.OkOnly))
                If MayContinue AndAlso result = MsgBoxResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Olddwgnames.Length > 0 Then
                    Dim sMessage As String = "Eine oder mehrere IDs in dieser Zeichnung kommen schon in folgenden Zeichnungen vor '"
                    For Each olddwg In Olddwgnames
                        sMessage = sMessage & olddwg & ", "
                    Next
                    sMessage = sMessage & "' vor. " & vbNewLine & "Bitte kontrollieren Sie ob dies beabsichtigt ist."

                    ' Only OK together with tolerance 1 returns True. Cancel, or any answer under
                    ' another tolerance, returns False.
                    Dim result = MsgBox(sMessage, If(MayContinue, MsgBoxStyle.OkCancel, MsgBoxStyle.OkOnly))
                    If MayContinue AndAlso result = MsgBoxResult.Ok Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If

            End If

        End If
    End Function


    ''' <summary>
    ''' Compares file names only, ignoring folder and case, so the same drawing reached through
    ''' different paths matches. Any exception, such as invalid path characters or a Nothing path
    ''' reaching ToUpper, gives False.
    ''' </summary>
    Private Shared Function DwgNameOnlyCheck(ByVal oldDwgPath As String, ByVal curDwgPath As String) As Boolean
        Try
            'bei Vergleich der Pfade kommt es zu Unterschieden, wenn auf einem Rechner ein von einander abweichende Pfade eingetragen sind.
            'Das Problem besteht bereits seit langem, worwegen die Dateinamen in Großbuchstaben übertragen und verglichen werden.

            Dim oldDwgName As String = Path.GetFileName(oldDwgPath).ToUpper
            Dim curDwgname As String = Path.GetFileName(curDwgPath).ToUpper()
            If oldDwgName = curDwgname Then

                Return True
            End If
        Catch ex As Exception

        End Try

        Return False
    End Function

    Public Shared Sub doImport(ByRef DwgFilesColl As Collection, ByRef GewerkItems As List(Of RKVGewerkItem), ByVal ConfigItem As RKVConfigItem,
                               ByVal DrawIdErrors As Boolean, ByVal CheckErrorsExtended As Boolean,
                               ByVal SaveToDB As Boolean, ByVal RKVViewExport As Boolean,
                               ByRef RKVSettings As RKVSettings,
                               ByVal PathFromMultiImp As String, ByVal RebuildStructure As Boolean, ByVal DrawSuccessHatch As Boolean,
                               ByVal ignoreMoreViewports As Boolean, ByVal DoCheckOnly As Boolean)



        ' A Nothing or empty collection only logs a message. The xref cleanup after this If still
        ' runs.
        If DwgFilesColl IsNot Nothing AndAlso DwgFilesColl.Count > 0 Then

            ' Remembered so the active layout can be switched back after each drawing.
            Dim AcadCurrentLayout As String = LayoutManager.Current.CurrentLayout.ToUpper

            Dim AttTranslations As Collection = Nothing
            ' A config file ending in .webdef marks a web setup. Like on the lowercased name makes
            ' this suffix test ignore case. No translation strings are loaded in that case, so
            ' AttTranslations stays Nothing.
            If Not (RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef") Then
                AttTranslations = RKVConfigDb.getAttTranslateStrings()
            End If


            Dim AttCheckItems As List(Of RKVCheckAttValueItem) = Nothing
            If CheckErrorsExtended AndAlso Not (RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef") Then
                AttCheckItems = RKVConfigDb.getCheckAttValueItems()
            End If

            ' Shared state in RKVGeomLib is reset once per run, not per drawing.
            RKVGeomLib.lastTableName = ""
            RKVGeomLib.DTDrawingRef = Nothing

            For Each dwgFileName As String In DwgFilesColl

                Dim ACADDoc As Document = Nothing

                Dim DwgLock As DocumentLock = Nothing

                ' Each drawing has its own Try, so a failure is logged and the loop moves on.
                ' Finally always releases the lock and passes the document to
                ' finalizeDwgAfterHandling.
                Try 'CATCH FOR MULTI FILE TRANS-ACTIONS

                    'Vorgehensweise
                    '1. Konfiguration übernehmen
                    '2. Öffnen der zu bearbeitenden Zeichnung
                    '3. Initialiserung
                    '4. Durchführung Import
                    '5. Prüfung auf Fehler
                    '6. Export nach Zusammenfassung

                    If dwgFileName.ToUpper = ImportSynonym_CurrentDwg Then
                        ' The constant is uppercase, so the synonym matches in any case.
                        ACADDoc = TORTERIOAcConn.AcadDocument_Current
                    Else
                        ACADDoc = openAcadDocument(TORTERIOAcConn.AcadDocCOLL, dwgFileName, False)
                    End If

                    If ACADDoc Is Nothing Then
                        If dwgFileName.ToUpper = ImportSynonym_CurrentDwg Then
                            TORTERIOMessaging.MessageAdd("Fehler beim Zugriff auf die aktuelle Zeichnung. Stellen sie bitte sicher, daß Sie eine Zeichnung geöffnet haben.", "RKVImport-->DoImport", Nothing, TORTERIOMessaging.MsgTypes.Everything)
                        Else
                            TORTERIOMessaging.MessageAdd("Fehler beim Zugriff auf die Zeichnung(" & dwgFileName & "). Stellen sie bitte sicher, daß die Datei zugreifbar ist.", "RKVImport-->DoImport", Nothing, TORTERIOMessaging.MsgTypes.Everything)
                        End If
                        Continue For
                    End If


                    Dim DBDrawingName As String = System.IO.Path.GetFileNameWithoutExtension(ACADDoc.Name)

                    ' This only warns. Processing of the drawing continues.
                    If DBDrawingName.Contains(".") Then
                        TORTERIOMessaging.MessageAdd("Der Dateiname enthält ungültige Zeichen(.)", "Import", Nothing, TORTERIOMessaging.MsgTypes.Error, Nothing)
                    End If

                    Dim stepOk As Boolean = (ACADDoc IsNot Nothing)

                    ' Each step runs only if the previous one succeeded. The lock is taken before
                    ' the drawing is changed. Earlier error marks, result objects, success hatches
                    ' and AEC temporary objects are removed before new results are read.
                    If stepOk Then DwgLock = ACADDoc.LockDocument()
                    If stepOk Then stepOk = (DwgLock IsNot Nothing)
                    If stepOk Then stepOk = RKVGeomLib.prepareDwgForHandling(ACADDoc, "Model")
                    If stepOk Then stepOk = RKVGeomLib.registerEedAppNames(ACADDoc)
                    If stepOk Then stepOk = RKVGeomLib.deleteErrorObjects(ACADDoc, RKVSettings)
                    If stepOk Then stepOk = RKVGeomLib.deletePreviousResultObjects(ACADDoc, GewerkItems)
                    If stepOk Then stepOk = RKVGeomLib.deleteSuccessHatch(ACADDoc, My.Settings.RKVSuccessHatchLayer)
                    If stepOk Then stepOk = RKVGeomLib.deleteAECTempObjs(ACADDoc)

                    ' Additional functions run whatever stepOk holds at this point.
                    If ConfigItem.Execute_AddFuncIDs <> String.Empty Then

                        ' Commas and semicolons both separate IDs. A blank entry, such as the one
                        ' after the ";" in "3;", is skipped. CInt throws on a non-numeric one. That throw
                        ' happens outside the inner Try, so the outer handler ends the work on
                        ' this drawing.
                        Dim addFuncIDStrArray As String() = ConfigItem.Execute_AddFuncIDs.Replace(",", ";").Split(";".ToCharArray())
                        For Each addfuncidstr As String In addFuncIDStrArray
                            If addfuncidstr.Trim = String.Empty Then Continue For
                            ' SelectedItem is shared state and is overwritten for each ID.
                            RKVAddFuncItem.SelectedItem = RKVAddFuncItem.GetAddFuncItemByID(CInt(addfuncidstr))
                            If RKVAddFuncItem.SelectedItem IsNot Nothing Then
                                Try
                                    Dim AddFuncGewerkItems As List(Of RKVGewerkItem) = RKVConfigDb.getGewerkItems(RKVAddFuncItem.SelectedItem.ConfigID)

                                    If Not RKVAddFunc.execAddFunc(RKVAddFuncItem.SelectedItem, AddFuncGewerkItems, AttTranslations, RKVCurrentSettings.getSharedInstance()) Then
                                        TORTERIOMessaging.MessageAdd("Zusatzfunktion (" & RKVAddFuncItem.SelectedItem.FuncBez & ") konnte nicht fehlerfrei durchgeführt werden", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, TORTERIOMessaging.MsgTypes.Everything)

                                    End If
                                Catch ex As Exception
                                    TORTERIOMessaging.MessageAdd("Unbekannter Fehler bei Ausführung der Zusatzfunktion", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", ex, TORTERIOMessaging.MsgTypes.Everything)
                                End Try
                            Else
                                TORTERIOMessaging.MessageAdd("Zusatzfuncktion nicht gefunden", "TORTERIO.UC_RKVMainUI.CMD_RKVMain_AddFunctionsStart", Nothing, TORTERIOMessaging.MsgTypes.Everything)
                            End If
                        Next

                    End If

                    Dim ResultObjects As List(Of RKVResultObj) = Nothing

                    ' The layouts are read once and reused for view evaluation, export and the
                    ' log. When this is Nothing, those steps do nothing.
                    Dim Layouts2Export As List(Of TORTERIOLayout) = RKVExport.getDwfLayouts(ACADDoc, ConfigItem.ExportDwfBlockName, ConfigItem.ExportDwfBlockLayer)

                    If GewerkItems IsNot Nothing AndAlso GewerkItems.Count > 0 Then
                        '3.  Importieren der neuen Flächen/Objekte anhand der Formel, temporäre Geometrietabelle aufbauen
                        If stepOk Then stepOk = RKVGeomLib.getResultGeomObjects(ACADDoc, GewerkItems, ConfigItem.ConfigID, DrawIdErrors, AttCheckItems, AttTranslations, ResultObjects, RKVCurrentSettings.getSharedInstance())
                        '4. Prüfung auf Fehler
                        '-> doppelte Geometrie
                        '-> IDs über Mehrfachansichten in einer Zeichnung

                        Dim checkDwgNames As String() = Nothing

                        ' A tolerance of 2 skips the lookup. checkDwgNames then stays Nothing and
                        ' DwgNameCheck passes. A value of 1 lets the user continue past a
                        ' conflict. Any other value only informs the user and stops.
                        If RKVCurrentSettings.getSharedInstance.RKVConfig_CheckLastPathTolerance <> 2 Then
                            checkDwgNames = GetDwgNames2ResObjs(ResultObjects, RKVCurrentSettings.getSharedInstance.RKVConfig_CheckLastPathToleranceIgnoreGewerke)
                        End If

                        ' An earlier failure stays. DoCheckOnly skips the drawing-name dialog.
                        ' The value set here decides whether the view, check, database and
                        ' export steps below run.
                        stepOk = stepOk AndAlso (DoCheckOnly OrElse DwgNameCheck(checkDwgNames, ACADDoc.Name))

                        'look id combined export
                        If stepOk Then
                            If SaveToDB OrElse RKVViewExport Then
                                If Layouts2Export IsNot Nothing Then

                                    For Each dwfLayout In Layouts2Export

                                        Dim ViewPEdges As Teigha.Geometry.Point3dCollection = RKVExport.GetViewPEdges(ACADDoc, dwfLayout.objID, False)

                                        MultiLayout.BewerteElemLayout(ACADDoc, dwfLayout, ResultObjects, ViewPEdges, RKVSettings, PathFromMultiImp, RebuildStructure)

                                    Next

                                End If
                            End If
                        End If


                        If stepOk Then stepOk = RKVGeomLib.checkRKVResultObjects(ACADDoc, ResultObjects, GewerkItems, AttCheckItems, DrawIdErrors, RKVCurrentSettings.getSharedInstance(), DrawSuccessHatch, My.Settings.RKVSuccessHatchLayer)

                        '5. Anzeige erzeugter Objekte in der Zeichnung
                        If stepOk Then stepOk = TORTERIO.F_ErrOutput.setErrObjList(ResultObjects)


                        'test DB file 
                        If (RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef") Then

                            'write to tables

                            'use standard settings and save geometry in geometry-table
                            RKVSettings.RKVConfig_WriteGeometrytable = True

                        Else

                            'check, if there is a geometry table

                            Try
                                ' Preset to False so that a failing query, for example on a
                                ' backend without SQL Server's sys.tables, leaves geometry-table
                                ' writing off.
                                RKVSettings.RKVConfig_WriteGeometrytable = False
                                Dim GeomTableCheck As System.Data.DataTable = RKVConfigDb.RunQuery("Select name from sys.tables where name = 'T_ITEMS_GEOM'", True)

                                If GeomTableCheck IsNot Nothing AndAlso GeomTableCheck.Rows.Count > 0 Then
                                    RKVSettings.RKVConfig_WriteGeometrytable = True
                                End If

                            Catch ex As Exception

                            End Try


                        End If


                        '6. Abgleich mit der DB
                        If Not (RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef") Then

                            If (stepOk AndAlso SaveToDB) Then
                                '6.1. Löschen überholter Geometrie
                                stepOk = setDbEndDatesTemp(ACADDoc, GewerkItems, RKVSettings)
                            End If
                        End If

                        If (stepOk AndAlso SaveToDB) Then
                            '6.2. Aktualisieren der Geometrie in der DB
                            stepOk = saveGeomToDB(ACADDoc, AttTranslations, ResultObjects, RKVSettings)
                        End If

                        If Not (RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef") Then

                            If (stepOk AndAlso SaveToDB) Then
                                '6.3. Aktualisieren Enddatum gelöschter Objekte
                                stepOk = setDbEndDatesUpdate(ACADDoc, GewerkItems, RKVSettings)
                            End If
                        End If
                    End If


                    '7. Export der gefundenen und erzeugten Objekte
                    If (stepOk AndAlso RKVViewExport) Then
                        '7.1. Erzeugen der XML-Objektliste
                        '7.2. RKV-Block und Daten in Zeichnung kopieren
                        If Not RKVExport.exportGeom(ACADDoc, ConfigItem, GewerkItems, ResultObjects, RKVViewExport Or RkvExportSettings.RKVConfExport_AsDwf, RKVViewExport Or RkvExportSettings.RKVConfExport_AsXml, AttTranslations, RKVCurrentSettings.getSharedInstance(), DwgLock, My.Settings.RKVPlotFunctions_CopyLayout, Layouts2Export, PathFromMultiImp, RebuildStructure, RKVSettings.RKVConfig_Xref2RkvView, False, RkvExportSettings.RKVConfExport_AsIFC) Then
                            TORTERIOMessaging.MessageAdd("Fehler bei Export aufgetreten, Export wurde abgebrochen", "TORTERIO.RKV.RKVImport.doImport", Nothing, TORTERIOMessaging.MsgTypes.Everything)
                            stepOk = False
                        End If

                    End If

                    'Erzeugen der Log-Informationen
                    Dim logDateText As String = Now.ToString("yyyyMMdd")
                    Dim logTimeText As String = Now.ToString("HHmmss")

                    saveLog(ACADDoc, ResultObjects, RKVSettings, GewerkItems, SaveToDB, RKVViewExport, Layouts2Export, logDateText, logTimeText)
                    If RKVConfigDb.RKVConfig_MdbFullFileName.ToLower Like "*.webdef" Then
                        If stepOk AndAlso (SaveToDB OrElse RKVViewExport) Then
                            Dim folderTmp = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "tempExp")
                            RKVGeomLib.CleanTmpDir(folderTmp)
                            Dim folderDWFExp = System.IO.Path.Combine(folderTmp, "RKVView")
                            If Not System.IO.Directory.Exists(folderDWFExp) Then
                                System.IO.Directory.CreateDirectory(folderDWFExp)
                            End If

                            ' Missing tables are created empty so that every XML and schema file
                            ' pair exists in the package.
                            If RKVGeomLib.inMemoryTableAreas Is Nothing Then
                                RKVGeomLib.inMemoryTableAreas = RKVGeomLib.InMemoryCreateTable_T_ITEMS_AREAS()
                            End If
                            RKVGeomLib.inMemoryTableAreas.WriteXmlSchema(System.IO.Path.Combine(folderTmp, "T_ITEMS_AREA_Schema.xml"))
                            RKVGeomLib.inMemoryTableAreas.WriteXml(System.IO.Path.Combine(folderTmp, "T_ITEMS_AREA.xml"))


                            If RKVGeomLib.inMemoryTablePoint Is Nothing Then
                                RKVGeomLib.inMemoryTablePoint = RKVGeomLib.InMemoryCreateTable_T_ITEMS_Point()
                            End If
                            RKVGeomLib.inMemoryTablePoint.WriteXmlSchema(System.IO.Path.Combine(folderTmp, "T_ITEMS_POINT_Schema.xml"))
                            RKVGeomLib.inMemoryTablePoint.WriteXml(System.IO.Path.Combine(folderTmp, "T_ITEMS_POINT.xml"))

                            If RKVGeomLib.inMemoryTableLine Is Nothing Then
                                RKVGeomLib.inMemoryTableLine = RKVGeomLib.InMemoryCreateTable_T_ITEMS_Line()
                            End If
                            RKVGeomLib.inMemoryTableLine.WriteXmlSchema(System.IO.Path.Combine(folderTmp, "T_ITEMS_LINE_Schema.xml"))
                            RKVGeomLib.inMemoryTableLine.WriteXml(System.IO.Path.Combine(folderTmp, "T_ITEMS_LINE.xml"))


                            If RKVGeomLib.inMemoryTableGeom Is Nothing Then
                                RKVGeomLib.inMemoryTableGeom = RKVGeomLib.InMemoryCreateTable_T_ITEMS_Geom()
                            End If
                            RKVGeomLib.inMemoryTableGeom.WriteXmlSchema(System.IO.Path.Combine(folderTmp, "T_ITEMS_GEOM_Schema.xml"))
                            RKVGeomLib.inMemoryTableGeom.WriteXml(System.IO.Path.Combine(folderTmp, "T_ITEMS_GEOM.xml"))

                            If RKVGeomLib.inMemoryTableDrawingRef Is Nothing Then
                                RKVGeomLib.inMemoryTableDrawingRef = RKVGeomLib.InMemoryCreateTable_T_ITEMS_DrawingRef()
                            End If
                            RKVGeomLib.inMemoryTableDrawingRef.WriteXmlSchema(System.IO.Path.Combine(folderTmp, "T_ITEMS_DRAWING_REF_Schema.xml"))
                            RKVGeomLib.inMemoryTableDrawingRef.WriteXml(System.IO.Path.Combine(folderTmp, "T_ITEMS_DRAWING_REF.xml"))


                            ' inMemoryTableUebernahme_LOG must already exist at this point. It
                            ' gets no Nothing check like the tables above.
                            RKVGeomLib.inMemoryTableUebernahme_LOG.WriteXmlSchema(System.IO.Path.Combine(folderTmp, "T_UEBERNAHME_LOG_Schema.xml"))
                            RKVGeomLib.inMemoryTableUebernahme_LOG.WriteXml(System.IO.Path.Combine(folderTmp, "T_UEBERNAHME_LOG.xml"))

                            'WebHandle Namensübernahme
                            Dim strdwfname = RKVGeomLib.inMemoryTableUebernahme_LOG.Rows(0).Item("DWF_Name").ToString
                            If strdwfname Is String.Empty Then
                                strdwfname = System.IO.Path.GetFileName(ACADDoc.Name)
                            End If
                            Dim ExpDrawingName As String = System.IO.Path.GetFileNameWithoutExtension(strdwfname)
                            For Each exportedFile In System.IO.Directory.GetFiles(RkvExportSettings.RKVConfExport_DwfXml_OutputDirectory)
                                Dim copyFile As Boolean = False
                                'Namensübereinstimmung prüfen

                                If System.IO.Path.GetFileNameWithoutExtension(exportedFile).ToUpper Like ExpDrawingName.ToUpper & "*" Then
                                    copyFile = True
                                End If

                                'WebHandle dwf und xml schon in der Exporttabelle, also alle dwfne und xmle rüberkopieren, die noch nicht exportiert waren.
                                For Each row As System.Data.DataRow In RKVGeomLib.inMemoryTableUebernahme_LOG.Rows
                                    If row("DWF_Name").ToString <> String.Empty Then
                                        If System.IO.Path.GetFileNameWithoutExtension(exportedFile).ToUpper Like row("DWF_NAME").ToString.ToUpper & "*" Then
                                            copyFile = True
                                        End If
                                    End If
                                Next

                                'jetzt noch exportedFile exportieren
                                If copyFile = True Then

                                    Dim targetFile = System.IO.Path.Combine(folderDWFExp, System.IO.Path.GetFileName(exportedFile))

                                    ' An existing copy is never overwritten. A message is logged
                                    ' instead.
                                    If Not (System.IO.File.Exists(targetFile)) Then
                                        System.IO.File.Copy(exportedFile, targetFile)
                                    Else
                                        TORTERIOMessaging.MessageAdd("Datei schon vorhanden. (" & exportedFile & ")", "FImportExportDB-->Export")
                                    End If
                                End If
                            Next
                            'Exportinfo anlegen
                            Dim exinfo As New TORTERIO.ExportInfo

                            exinfo.CustomerDWFPath = ""
                            exinfo.CustomerDWGPath = System.IO.Path.GetDirectoryName(ACADDoc.Name)
                            exinfo.DWGFilesRel = System.IO.Path.GetFileName(ACADDoc.Name)

                            Dim ExportInfoPath As String = System.IO.Path.Combine(folderTmp, "Exportinfo.xml")
                            ' An empty XmlRootAttribute leaves the root element named after the
                            ' type.
                            Dim xmlSerializerExportInfo As New System.Xml.Serialization.XmlSerializer(GetType(TORTERIO.ExportInfo), New System.Xml.Serialization.XmlRootAttribute())
                            Dim xmlStreamWriterExportInfo As New System.IO.StreamWriter(ExportInfoPath)
                            xmlSerializerExportInfo.Serialize(xmlStreamWriterExportInfo, exinfo)
                            xmlStreamWriterExportInfo.Flush()
                            xmlStreamWriterExportInfo.Close()

                            'zippen
                            Dim ACADDWGName As String = ACADDoc.Name

                            Dim zip As New ZipFile()
                            ' AddDirectory puts the contents of folderTmp, including the RKVView
                            ' folder, at the archive root.
                            zip.AddDirectory(folderTmp)

                            ' The archive is written beside the drawing: "Plan.dwg" gives
                            ' "Plan.RKVExp".
                            Dim strRKVExportPath As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(ACADDWGName), System.IO.Path.GetFileNameWithoutExtension(ACADDWGName) & ".RKVExp")

                            Using zip
                                zip.Save(strRKVExportPath)
                            End Using

                            ' Callers cannot await an Async Sub. It returns at its first Await, so
                            ' doImport moves on while the upload runs, and the upload reports its
                            ' errors itself.
                            UploadRKVExport(strRKVExportPath)

                        End If
                    End If
                    'Rückstellung auf Autocad Originallayout
                    Try
                        ' Switching back to the remembered layout is best effort. Failures are
                        ' ignored.
                        If AcadCurrentLayout <> String.Empty Then
                            If LayoutManager.Current.CurrentLayout.ToUpper <> AcadCurrentLayout.ToUpper Then
                                LayoutManager.Current.CurrentLayout = AcadCurrentLayout
                            End If
                        End If

                    Catch ex As Exception

                    End Try
                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Fehler bei Zugriff auf Zeichnung '" & dwgFileName & "'", "TORTERIO.RKV.RKVImport.doImport", ex, TORTERIOMessaging.MsgTypes.Everything)

                Finally

                    ' The lock is released before finalizing. The second argument is True only for
                    ' drawings opened here, not for the current drawing.
                    If DwgLock IsNot Nothing Then
                        DwgLock.Dispose()
                        DwgLock = Nothing
                    End If

                    RKVGeomLib.finalizeDwgAfterHandling(ACADDoc, dwgFileName.ToUpper <> ImportSynonym_CurrentDwg, RKVSettings)

                End Try
            Next


        Else
            TORTERIOMessaging.MessageAdd("Keine Zeichnungen für Import übergeben", "TORTERIO.RKV.RKVImport.doImport", Nothing, TORTERIOMessaging.MsgTypes.Everything)
        End If
        ' Runs once after all drawings, also when none were passed.
        RKVConfigDb.CloseAllXrefTrAct()
        RKVConfigDb.XrefDbs = Nothing

    End Sub

    ''' <summary>
    ''' Returns Nothing when the document or block name is missing, or on an error outside the
    ''' search. Otherwise it returns a list, which is empty when nothing matches. Errors inside the
    ''' search are logged, and the references found so far are returned.
    ''' </summary>
    Public Shared Function getKonfigBlocks(ByRef AcadDoc As Document, ByVal DwfMarkBlockName As String, ByVal DwfMarkBlockLayerName As String) As List(Of BlockReference)

        Dim result As List(Of BlockReference)

        If AcadDoc IsNot Nothing AndAlso DwfMarkBlockName IsNot Nothing AndAlso DwfMarkBlockName.Length > 0 Then
            Dim ACADTrans As Transaction = Nothing
            Try
                result = New List(Of BlockReference)
                Dim layerName As String = ""
                Try
                    ACADTrans = AcadDoc.TransactionManager.StartTransaction
                    ' A blank layer name searches all layers.
                    If DwfMarkBlockLayerName IsNot Nothing AndAlso DwfMarkBlockLayerName.Trim().Length > 0 Then
                        layerName = DwfMarkBlockLayerName.Trim()
                    Else
                        layerName = "*"
                    End If

                    Dim selSet As Bricscad.EditorInput.SelectionSet = getSelectionSet_ByBlockNames(AcadDoc.Editor, DwfMarkBlockName.Trim(), layerName, False, False, "")

                    If selSet IsNot Nothing AndAlso selSet.Count > 0 Then


                        For myindex As Integer = 0 To selSet.Count - 1
                            Dim obj As BlockReference = selSet.GetObjectIds(myindex).Open(OpenMode.ForRead)
                            result.Add(obj)
                        Next

                    End If

                Catch ex As Exception
                    TORTERIOMessaging.MessageAdd("Fehler bei Konfigurationsblock-Suche", "TORTERIO.RKV.RKVImport.getKonfigBlocks", ex, TORTERIOMessaging.MsgTypes.Everything)
                Finally
                    ' Disposing without Commit ends the transaction. The blocks were opened
                    ' outside it and stay open for read until the caller disposes them.
                    If ACADTrans IsNot Nothing Then
                        ACADTrans.Dispose()
                        ACADTrans = Nothing
                    End If
                End Try

            Catch ex As Exception
                If ACADTrans IsNot Nothing Then ACADTrans.Dispose()
                result = Nothing
            End Try
        Else
            result = Nothing
        End If

        getKonfigBlocks = result
    End Function

    Public Shared Sub doRaumPlot(ByRef AcadDoc As Document, ByRef RaumGewerkItem As RKVGewerkItem, ByVal ConfigItem As RKVConfigItem, ByVal LayoutName As String,
                            ByVal PlotToDevice As Boolean, ByVal PlotFileExtension As String, ByVal ZoomFaktor As Double, ByVal ZoomScaleType As String,
                            ByVal MarkerCreate As Boolean, ByVal MarkerBlockName As String, ByVal MarkerLayerName As String, ByVal MarkerBlScale As Double, ByVal ZoomToOption As Integer,
                            ByRef RKVSettings As RKVSettings, ByRef RaumFilter As Boolean, ByRef RaumFilterStart As String, ByRef RaumFilterEnd As String)

        ' ZoomFaktor must be above 0. LayoutName must not be Nothing, because Trim runs on it
        ' before the other tests.
        If AcadDoc IsNot Nothing AndAlso LayoutName.Trim.Length > 0 AndAlso RaumGewerkItem IsNot Nothing AndAlso ConfigItem IsNot Nothing AndAlso ZoomFaktor > 0 Then

            Dim DwgLock As DocumentLock = Nothing


            Dim AttTranslations As Collection = RKVConfigDb.getAttTranslateStrings()

            Dim stepOk As Boolean = (AcadDoc IsNot Nothing)

            If stepOk Then DwgLock = AcadDoc.LockDocument

            If stepOk Then stepOk = (DwgLock IsNot Nothing)

            If stepOk Then stepOk = RKVGeomLib.prepareDwgForHandling(AcadDoc, LayoutName)
            'registriere App-Names für Mini-Layer-Manager
            If stepOk Then stepOk = RKVGeomLib.registerEedAppNames(AcadDoc)

            '2.	Lesen der Geometrie aus der aktuellen DWG gefiltert nach Gewerk
            Dim ResultObjects As List(Of RKVResultObj) = Nothing

            Dim GewerkItems As New List(Of RKVGewerkItem)

            GewerkItems.Add(RaumGewerkItem)

            If GewerkItems IsNot Nothing AndAlso GewerkItems.Count > 0 Then
                If stepOk Then stepOk = RKVGeomLib.getResultGeomObjects(AcadDoc, GewerkItems, ConfigItem.ConfigID, False, Nothing, AttTranslations, ResultObjects, RKVSettings)
                If stepOk Then stepOk = (ResultObjects IsNot Nothing AndAlso ResultObjects.Count > 0)
            End If

            If stepOk Then

                ' BACKGROUNDPLOT 0 makes plotting run in the foreground. The old value is restored
                ' only when it was nonzero, since 0 is what is set here.
                Dim oldBackGroundPlot As Integer = CInt(getAcadDocCOM(AcadDoc, True).GetVariable("BACKGROUNDPLOT"))

                getAcadDocCOM(AcadDoc, True).SetVariable("BACKGROUNDPLOT", 0)

                'für jede Acad-Geometrie einen Plot/DWF ausgeben

                For Each ResObj In ResultObjects

                    'kein Plotten für die Bezeichnung, nur Kreis und Fläche
                    If Not (ResObj.GetType.Equals(GetType(RKVResultLabel))) Then
                        If ResObj.IDisOK Then
                            Dim plotIt As Boolean = True

                            ' The bounds are inclusive and compared as strings. With the range
                            ' "R1" to "R5", "R10" passes because it sorts between them.
                            If RaumFilter = True Then
                                plotIt = (ResObj.pIDResultValue >= RaumFilterStart)
                                If plotIt = True Then
                                    plotIt = (ResObj.pIDResultValue <= RaumFilterEnd)
                                End If
                            End If
                            If plotIt = True Then

                                stepOk = doPlot(AcadDoc, ResObj, RaumGewerkItem, ConfigItem, AttTranslations, PlotToDevice, PlotFileExtension, ZoomFaktor, ZoomScaleType, MarkerCreate, MarkerBlockName, MarkerLayerName, MarkerBlScale, ZoomToOption)
                            End If
                            ' The first failed plot stops the loop.
                            If Not (stepOk) Then Exit For
                        End If
                    End If
                Next

                If Not (stepOk) Then
                    TORTERIOMessaging.MessageAdd("Fehler bei Plotausgabe aufgetreten, Funktion abgebrochen", "TORTERIO.RKV.RKVImport.doRaumPlot", Nothing, TORTERIOMessaging.MsgTypes.Everything)
                End If

                If oldBackGroundPlot <> 0 Then
                    getAcadDocCOM(AcadDoc, True).SetVariable("BACKGROUNDPLOT", oldBackGroundPlot)
                End If
            End If
            If DwgLock IsNot Nothing Then DwgLock.Dispose()

        Else
            TORTERIOMessaging.MessageAdd("Umzureichende Parameter für Raumplot, Funktion abgebrochen", "TORTERIO.RKV.RKVImport.doRaumPlot", Nothing, TORTERIOMessaging.MsgTypes.Everything)
        End If
    End Sub

    Private Shared Function doPlot(ByRef AcadDoc As Document, ByRef ResObj As RKVResultObj, ByRef RaumGewerkItem As RKVGewerkItem, ByVal ConfigItem As RKVConfigItem, ByRef AttTransList As Collection, ByVal PlotToDevice As Boolean, ByVal PlotFileExtension As String, ByVal ZoomFaktor As Double, ByVal ZoomScaleType As String,
                            ByVal MarkerCreate As Boolean, ByVal MarkerBlockName As String, ByVal MarkerLayerName As String, ByVal MarkerBlScale As Double, ByVal ZoomToOption As Integer) As Boolean

        MsgBox("In BricsCAD aktuell nicht unterstützt")
        Return False
    End Function

    ''' <summary>
    ''' 1.	Alle Daten, die in der Datenbank als voricher Raum vorliegen deren ID aber nicht mehr existieren und deren Gewerk reimportiert wurden, auf Ende setzen.
    ''' </summary>
    ''' <param name="AcadDoc">Dokument</param>
    ''' <param name="GewerkItems">Gewerk-Items</param>
    ''' <param name="settings">Einstellungen</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function setDbEndDatesTemp(ByRef AcadDoc As Document, ByRef GewerkItems As List(Of RKVGewerkItem), ByVal settings As RKVSettings) As Boolean
        ' The drawing's file name is the key. The flag decides whether the geometry table takes
        ' part.
        Return RKVConfigDb.setEndDatesTEMP(getAcadDocFileName(AcadDoc), GewerkItems, settings.RKVConfig_WriteGeometrytable)
    End Function

    Public Shared Function setDbEndDatesUpdate(ByRef AcadDoc As Document, ByRef GewerkItems As List(Of RKVGewerkItem), ByVal settings As RKVSettings) As Boolean
        Return RKVConfigDb.setEndDatesUpdate(getAcadDocFileName(AcadDoc), GewerkItems, settings.RKVConfig_WriteGeometrytable)
    End Function


    Public Shared Function saveGeomToDB(ByRef AcadDoc As Document, ByRef AttTransColl As Collection, ByRef ResultObjects As List(Of RKVResultObj), ByRef RKVSettings As RKVSettings) As Boolean
        Return RKVGeomLib.saveGeomToDB(AcadDoc, AttTransColl, ResultObjects, RKVSettings)
    End Function
    ''' <summary>
    ''' 7.	Erzeugen einer Instanz in der Log-Datei mit dem Status OK nach den Anforderungen an das Log.
    ''' </summary>
    ''' <param name="AcadDoc">Arbeitsdokument</param>
    ''' <param name="ResultObjects">Ergebnisobjekte zur Überprüfung auf Fehler</param>
    ''' <remarks></remarks>
    Public Shared Sub saveLog(ByRef AcadDoc As Document, ByRef ResultObjects As List(Of RKVResultObj), ByRef RKVSettings As RKVSettings,
                              ByRef GewerkItems As List(Of RKVGewerkItem), ByVal doDBExport As Boolean, ByVal doRKVViewExport As Boolean,
                               Layouts2Export As List(Of TORTERIOLayout), LogDate As String, Logtime As String)
        ' Without export layouts no log entry is written.
        If Layouts2Export IsNot Nothing AndAlso Layouts2Export.Count > 0 Then
            For Each logLayout In Layouts2Export
                RKVGeomLib.saveLog(AcadDoc, ResultObjects, RKVSettings, GewerkItems, doDBExport, doRKVViewExport, logLayout.Layoutname, logLayout.DWFName, LogDate, Logtime, logLayout.Drawingconfig, logLayout.DWFFullPath)
            Next
        End If

    End Sub

    ''' <summary>
    ''' The whole file is read into memory and posted as multipart fields "name" and "file", with
    ''' the bearer token from the config.
    ''' </summary>
    Public Shared Async Sub UploadRKVExport(Filename As String)
        'RKV Package hochladen
        Dim urlRKVExp = RKVConfigDb.apiurlBase & "/UploadPlanPackage"

        ' Nobody awaits this Async Sub, so a failure or an error status is reported here.
        Try
            Using httpClient As New HttpClient()

                httpClient.DefaultRequestHeaders.Authorization = New AuthenticationHeaderValue("Bearer", RKVConfigDb.apiurltoken)
                Dim formData As MultipartFormDataContent = New MultipartFormDataContent()
                formData.Add(New StringContent(IO.Path.GetFileName(Filename)), "name")
                Dim fileContent = New ByteArrayContent(IO.File.ReadAllBytes(Filename))
                fileContent.Headers().ContentType = New MediaTypeHeaderValue("application/octet-stream")
                formData.Add(fileContent, "file", IO.Path.GetFileName(Filename))
                Dim reply = Await httpClient.PostAsync(urlRKVExp, formData)
                Dim res = Await reply.Content.ReadAsStringAsync()
                If Not reply.IsSuccessStatusCode Then TORTERIOMessaging.MessageAdd("Fehler beim Hochladen von '" & Filename & "' (" & CInt(reply.StatusCode) & "): " & res, "TORTERIO.RKV.RKVImport.UploadRKVExport", Nothing, TORTERIOMessaging.MsgTypes.Everything, True)
            End Using
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Fehler beim Hochladen von '" & Filename & "'", "TORTERIO.RKV.RKVImport.UploadRKVExport", ex, TORTERIOMessaging.MsgTypes.Everything, True)
        End Try
    End Sub

End Class
End Namespace
