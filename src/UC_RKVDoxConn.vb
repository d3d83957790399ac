Imports System.IO
Imports TORTERIO.TORTERIOAcadConn
Imports TORTERIO.TORTERIOTools



Public Class UC_RKVDoxConn
    Private Sub btn_DB_export_test_Click(sender As Object, e As EventArgs) Handles btn_DB_export_test.Click
        TORTERIO.RKV.RKVExport.WriteFileToDB(True)
    End Sub


    ''' <summary>
    ''' ROW_NUMBER keeps only the newest unprocessed import per attribute (CRDAT DESC, rownum = 1);
    ''' once it is marked processed, the next older pending value shows up on the following load.
    ''' </summary>
    Private sqlShowChanges As String = "
select 

planDef.PLAN_FILE_NAME,
planIns.END_DATE,

elemTypes.PLAN_ELEMENT_NAME,
elemDef.ELEMENT_NAME,
attType.PLAN_ATTRIBUTE_NAME,
att.VALUE_STRING,
att.VALUE_FLOAT,
attValImp.VALUE_STRING NEW_VALUE_STRING,


planDef.PLAN_ID,
planIns.PLAN_INSTANCE_ID,
ins.PLAN_ELEMENT_INSTANCE_ID,
att.PLAN_ELEMENT_ATTRIBUTE_ID,
ins.FOREIGN_KEY,
attValImp.ROW_ID

from [RKV].[T_PLAN_ELEMENT_INSTANCES] ins
inner join [RKV].[T_PLAN_INSTANCES] planIns on ins.PLAN_INSTANCE_ID = planIns.PLAN_INSTANCE_ID
inner join [RKV].[T_PLAN_DEFINITIONS] planDef on planIns.PLAN_ID = planDef.PLAN_ID
inner join [RKV].[T_PLAN_ELEMENT_DEFINITIONS] elemDef on ins.PLAN_ELEMENT_DEFINITION_ID = elemDef.PLAN_ELEMENT_DEFINITION_ID
inner join [RKV].[T_PLAN_ELEMENT_TYPES] elemTypes on elemDef.PLAN_ELEMENT_TYPE_ID = elemTypes.PLAN_ELEMENT_TYPE_ID
left join [RKV].[T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES] att on ins.PLAN_ELEMENT_INSTANCE_ID = att.PLAN_ELEMENT_INSTANCE_ID
left join [RKV].[T_PLAN_ATTRIBUTE_TYPES] attType on att.PLAN_ATTRIBUTE_TYPE_ID = attType.PLAN_ATTRIBUTE_TYPE_ID
left join 
(
              select *, ROW_NUMBER() OVER (PARTITION BY [PLAN_ELEMENT_ATTRIBUTE_ID] ORDER BY CRDAT DESC) rownum from [RKV].[T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP]
              where VALUE_PROCESSED is null 
) attValImp on att.PLAN_ELEMENT_ATTRIBUTE_ID = attValImp.PLAN_ELEMENT_ATTRIBUTE_ID and rownum = 1

where planIns.END_DATE is null
and attValImp.PLAN_ELEMENT_ATTRIBUTE_ID is not null AND PLAN_FILE_NAME='%FILENAME%'
"

    Private Sub cmd_LoadChanges_Click(sender As Object, e As EventArgs) Handles cmd_LoadChanges.Click
        Dim dgdata As DataTable

        ' Only the file name without path is matched against PLAN_FILE_NAME, and single quotes are
        ' doubled because the name is placed inside a SQL literal, e.g. O'Neil.dwg becomes
        ' O''Neil.dwg.
        dgdata = TORTERIO.RKV.RKVConfigDb.RunQuery(sqlShowChanges.Replace("%FILENAME%", IO.Path.GetFileName(TORTERIOAcConn.AcadDocument_Current.Name).Replace("'", "''")), True)

        ' Only the three designer columns are shown, bound by DataPropertyName; the other query
        ' columns stay in the DataTable for ElementChanged_Execute.
        dgChanges.AutoGenerateColumns = False
        dgChanges.AllowUserToAddRows = False
        dgChanges.AllowUserToDeleteRows = False

        dgChanges.DataSource = dgdata


        'Mnü erzeugen

        If mnuDoxChange IsNot Nothing Then mnuDoxChange.Dispose()
        mnuDoxChange = New ContextMenuStrip()
        ' The menu is built on load, so it is only there after changes have been loaded.
        mnuDoxChange.Items.Add("Änderung übernehmen", Nothing, AddressOf MarkElAsSolved)
        dgChanges.ContextMenuStrip = mnuDoxChange

    End Sub
    Private Sub Panel1_Paint(sender As Object, e As PaintEventArgs) Handles Panel1.Paint

    End Sub


    Private mnuDoxChange As ContextMenuStrip
    Private Sub MarkElAsSolved(ByVal sender As Object, ByVal e As Object)
        Dim selectedRows As DataGridViewSelectedRowCollection
        ' With FullRowSelect every selected row is applied, not just the clicked one.
        selectedRows = dgChanges.SelectedRows
        ElementChanged_Execute(selectedRows)
    End Sub
    Private Sub ElementChanged_Execute(selectedRows As DataGridViewSelectedRowCollection)
        Dim docLock As Bricscad.ApplicationServices.DocumentLock = Nothing
        Dim docCurrent As Bricscad.ApplicationServices.Document
        Dim tr As Teigha.DatabaseServices.Transaction = Nothing
        ' Only messages added after this ID are checked and shown in the Finally block.
        Dim lastMessageID As Long = TORTERIOMessaging.MessagesLastID()
        Dim processedRows As New List(Of Guid)
        Try
            docCurrent = Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument


            tr = docCurrent.Database.TransactionManager.StartTransaction()
            docLock = docCurrent.LockDocument

            For Each dr As DataGridViewRow In selectedRows
                ' Indexes 12, 7 and 13 are positions in the select list of sqlShowChanges
                ' (FOREIGN_KEY, NEW_VALUE_STRING, ROW_ID), so adding or reordering query columns
                ' shifts them.
                Dim handleElement As String = CType(dr.DataBoundItem, DataRowView).Row(12)
                Dim newVal As String = CType(dr.DataBoundItem, DataRowView).Row(7)
                Dim guidRowID As Guid = CType(dr.DataBoundItem, DataRowView).Row(13)


                ' FOREIGN_KEY holds the entity handle as hex text; the "&h" prefix makes CLng
                ' parse it as hex, e.g. "1A3" gives 419.
                Dim dbent As Teigha.DatabaseServices.Entity = tr.GetObject(docCurrent.Database.GetObjectId(False, New Teigha.DatabaseServices.Handle(CLng("&h" + handleElement)), 0), Teigha.DatabaseServices.OpenMode.ForWrite)
                ' Only attribute references are changed; for any other entity the import row is
                ' not marked and stays listed.
                If TypeOf dbent Is Teigha.DatabaseServices.AttributeReference Then
                    Dim dbAtt As Teigha.DatabaseServices.AttributeReference = dbent

                    dbAtt.TextString = newVal

                    ' The import row is marked processed once the drawing transaction has committed.
                    processedRows.Add(guidRowID)

                End If
            Next
            tr.Commit()
            tr.Dispose()
            tr = Nothing
            For Each guidRowID As Guid In processedRows
                RKV.RKVConfigDb.RunNonQuery("UPDATE [RKV].[T_PLAN_ELEMENT_INSTANCE_ATTRIBUTES_VALUEIMP] SET VALUE_PROCESSED=1 WHERE ROW_ID='" & guidRowID.ToString & "'", True)
            Next
            docLock.Dispose()
            docLock = Nothing
        Catch ex As Exception
            TORTERIOMessaging.MessageAdd("Es ist ein Fehler beim ausführen der Änderungen aufgetreten", , ex)
            If (tr IsNot Nothing) Then tr.Dispose()
            tr = Nothing
            If (docLock IsNot Nothing) Then docLock.Dispose()
            docLock = Nothing
        Finally
            If TORTERIOMessaging.MessagesErrOccured(lastMessageID) Then
                TORTERIOMessaging.MessagesShow(lastMessageID)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when work can go on in the active drawing; a No answer or an exception
    ''' leaves False.
    ''' </summary>
    Private Function GetDrawing(dwgname As String) As Boolean
        Try
            GetDrawing = False
            If dwgname = String.Empty Then
                'Zeichnung auswählen
                If MsgBox("Zu diesem Markup ist keine Zeichnung definiert." & vbNewLine &
                          "Möchten Sie es in der aktuellen Zeichnung anzeigen?", MsgBoxStyle.YesNo, "Keine Zeichnung definiert") = MsgBoxResult.No Then
                    '=> daher keinen Schritt weiter
                    GetDrawing = False
                Else
                    GetDrawing = True
                End If

            ElseIf dwgname <> String.Empty AndAlso Not IO.File.Exists(dwgname) Then
                'Wenn die Zeichnung nicht heruntergeladen wurde (nicht im lokalen Pfad existiert)
                If MsgBox("Die Zeichnung zu diesem Markup kann nicht gefunden werden." & vbNewLine &
                          "Möchten Sie es in der aktuellen Zeichnung anzeigen?" & vbNewLine &
                          vbNewLine & dwgname, MsgBoxStyle.YesNo, "Zeichnung nicht gefunden") = MsgBoxResult.No Then
                    '=> daher keinen Schritt weiter
                    Return False
                Else
                    GetDrawing = True
                End If
            ElseIf dwgname <> String.Empty AndAlso IO.File.Exists(dwgname) AndAlso dwgname.ToLower <> Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name.ToLower Then
                '=> die zeichnung existiert, ist aber nicht die aktuelle
                'Soll diese geöffnet werden?
                If MsgBox("Dieses Markup verweist auf eine andere Zeichnung." & vbNewLine &
                          dwgname & vbNewLine &
                          "Möchten Sie diese öffnen?", MsgBoxStyle.YesNo, "Zeichnung öffnen?") = MsgBoxResult.No Then
                    '=> In diesem Fall gleich abbrechen
                    Return False
                Else
                    'Öffnen
                    Dim tmpDoc As Bricscad.ApplicationServices.Document
                    tmpDoc = AcadVersionSpecific.openAcadDocument(TORTERIOAcConn.AcadDocCOLL, dwgname, False)
                    ' The opened drawing becomes active so later steps work on it.
                    Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument = tmpDoc
                    GetDrawing = True
                End If
            ElseIf Bricscad.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Name.ToLower = dwgname.ToLower Then
                GetDrawing = True
                Exit Function
            End If

        Catch ex As Exception
        End Try
    End Function

End Class
