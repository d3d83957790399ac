' The configuration database of the program: reads the config file named in the settings (a plain-
' text SQL definition, .sqldef, or for web mode a .webdef), keeps one connection to the database it
' names and runs the program's SQL there. The database is MariaDB reached through MySqlConnector; every
' connection runs with sql_mode MSSQL and NO_BACKSLASH_ESCAPES, so [brackets] quote names and || joins strings, and the
' database RKV stands for the schema RKV of the program's SQL.
'
' Config file: line 1 server (host or host:port), line 2 database, line 3 user;password, line 4 the
' language (read by RKV_UiMain.GetLanguageFromSQLDef); the lines after it are key=value:
' schema=..., exportdir=..., and in a .webdef apiurl=... and apitoken=...
Imports System.IO
Imports System.Data
Imports MySqlConnector
Imports TORTERIO.TORTERIOTools

Namespace RKV

    Partial Public Class RKVConfigDb

        ''' <summary>Stands in the default setting for the folder of the installed applications.</summary>
        Public Const AppsPathPlaceholder As String = "<TORTERIOAcadAppsPath>"

        Public Shared pRKVConfig_MdbFullFileName As String = ""
        ''' <summary>The schema named in the config file, which then also becomes RKVConfig_Schema (or RKVConfig_Schema when it names none).</summary>
        Public Shared pRKVConfig_SchemaName As String = ""
        ''' <summary>The export folder named in the config file, "" when it names none.</summary>
        Public Shared pRKVConfig_ExportDir As String = ""

        ''' <summary>Replaces %SCHEMA% in the SQL, followed by a dot; empty means no schema prefix.</summary>
        Public Shared RKVConfig_Schema As String = ""
        ''' <summary>Replaces &lt;TORTERIOAcadAppsPath&gt; in the config file name.</summary>
        Public Shared RKVConfig_TORTERIOAcadAppsBase As String = ""
        Public Shared RKVConfig_UseEnt2Geom As Boolean = False

        ''' <summary>Web mode (.webdef): base address of the upload service and its bearer token.</summary>
        Public Shared apiurlBase As String = ""
        Public Shared apiurltoken As String = ""

        Private Shared pConnection As MySqlConnection
        Private Shared pConnectionString As String = ""

        ''' <summary>
        ''' The config file as set by the callers. A new name drops the connection of the old one.
        ''' </summary>
        Public Shared Property RKVConfig_MdbFullFileName As String
            Get
                Return pRKVConfig_MdbFullFileName
            End Get
            Set(value As String)
                If value Is Nothing Then value = ""
                If value <> pRKVConfig_MdbFullFileName Then
                    CloseConnection()
                    pConnectionString = ""
                End If
                pRKVConfig_MdbFullFileName = value
            End Set
        End Property

        ''' <summary>The operator that joins two strings in the SQL of this database.</summary>
        Public Shared ReadOnly Property StringAndOperator As String
            Get
                Return "||"
            End Get
        End Property

        Public Shared ReadOnly Property isConnectionOpen As Boolean
            Get
                Return pConnection IsNot Nothing AndAlso pConnection.State = ConnectionState.Open
            End Get
        End Property

#Region "Config file"

        Private Shared Function ResolveFileName(ByVal filename As String) As String
            If filename Is Nothing Then Return ""
            Return filename.Replace(AppsPathPlaceholder, RKVConfig_TORTERIOAcadAppsBase)
        End Function

        ''' <summary>
        ''' Reads the config file: keys server, database, user, password, language and those of the
        ''' key=value lines after the fourth (lower case).
        ''' </summary>
        Private Shared Function ReadDefFile(ByVal filename As String) As Dictionary(Of String, String)
            Dim def As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim lines As String() = File.ReadAllLines(filename)
            Dim line As Func(Of Integer, String) = Function(i) If(lines.Length > i, lines(i).Trim, "")
            def("server") = line(0)
            def("database") = line(1)
            Dim userPw As String = line(2)
            Dim sep As Integer = userPw.IndexOf(";")
            def("user") = If(sep < 0, userPw, userPw.Substring(0, sep))
            def("password") = If(sep < 0, "", userPw.Substring(sep + 1))
            def("language") = line(3)
            For i As Integer = 4 To lines.Length - 1
                Dim eq As Integer = lines(i).IndexOf("=")
                If eq > 0 AndAlso Not lines(i).TrimStart.StartsWith("#") Then def(lines(i).Substring(0, eq).Trim) = lines(i).Substring(eq + 1).Trim
            Next
            Return def
        End Function

        Private Shared Function DefValue(ByVal def As Dictionary(Of String, String), ByVal key As String) As String
            If def.ContainsKey(key) Then Return def(key)
            Return ""
        End Function

        ''' <summary>
        ''' The connection string for the database the config file names; "" when the file is
        ''' missing or names no server.
        ''' </summary>
        Public Shared Function getOleConnectionString(ByVal filename As String) As String
            Try
                filename = ResolveFileName(filename)
                If filename = "" OrElse Not File.Exists(filename) Then Return ""
                Dim def = ReadDefFile(filename)
                If def("server") = "" Then Return ""
                Dim csb As New MySqlConnectionStringBuilder
                Dim server As String = def("server")
                If server.Contains(":") Then
                    csb.Port = CUInt(server.Substring(server.IndexOf(":") + 1))
                    server = server.Substring(0, server.IndexOf(":"))
                End If
                csb.Server = server
                csb.Database = def("database")
                csb.UserID = def("user")
                csb.Password = def("password")
                ' The sessions run with NO_BACKSLASH_ESCAPES (see OpenConnection); parameters are escaped so.
                csb.NoBackslashEscapes = True
                Return csb.ConnectionString
            Catch ex As Exception
                TORTERIOMessaging.MessageAdd("Konfigurationsdatei nicht lesbar (" & filename & ")", "TORTERIO.RKV.RKVConfigDb.getOleConnectionString", ex)
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Checks the config file set in RKVConfig_MdbFullFileName and takes its settings: schema,
        ''' export folder, the web addresses of a .webdef and the database connection, which is opened.
        ''' Returns the full file name, or "" when no file is set or it does not exist (with a
        ''' message unless Silent). A database that cannot be reached only adds a message.
        ''' </summary>
        Public Shared Function getFullFilenameChecked(Optional ByVal Silent As Boolean = False) As String
            Dim filename As String = ResolveFileName(pRKVConfig_MdbFullFileName)
            If filename = "" Then
                If Not Silent Then TORTERIOMessaging.MessageAdd("Keine Konfigurationsdatei angegeben", "TORTERIO.RKV.RKVConfigDb.getFullFilenameChecked", Nothing, TORTERIOMessaging.MsgTypes.Warning)
                Return ""
            End If
            If Not File.Exists(filename) Then
                If Not Silent Then TORTERIOMessaging.MessageAdd("Konfigurationsdatei nicht gefunden (" & filename & ")", "TORTERIO.RKV.RKVConfigDb.getFullFilenameChecked", Nothing, TORTERIOMessaging.MsgTypes.Warning)
                Return ""
            End If
            Try
                Dim def = ReadDefFile(filename)
                pRKVConfig_SchemaName = DefValue(def, "schema")
                If pRKVConfig_SchemaName = "" Then pRKVConfig_SchemaName = RKVConfig_Schema Else RKVConfig_Schema = pRKVConfig_SchemaName
                pRKVConfig_ExportDir = DefValue(def, "exportdir")
                apiurlBase = DefValue(def, "apiurl").TrimEnd("/"c)
                apiurltoken = DefValue(def, "apitoken")
            Catch ex As Exception
                If Not Silent Then TORTERIOMessaging.MessageAdd("Konfigurationsdatei nicht lesbar (" & filename & ")", "TORTERIO.RKV.RKVConfigDb.getFullFilenameChecked", ex)
                Return ""
            End Try
            Dim cs As String = getOleConnectionString(filename)
            If cs <> pConnectionString Then
                CloseConnection()
                pConnectionString = cs
            End If
            If cs <> "" Then OpenConnection(Not Silent)
            Return filename
        End Function

        ''' <summary>
        ''' Lets the user pick a config file. Returns the chosen file, or the current one when the
        ''' dialog is cancelled.
        ''' </summary>
        Public Shared Function selectRkvMdbViaDialog() As String
            Using dlg As New Windows.Forms.OpenFileDialog
                dlg.Title = "RKV - Konfigurationsdatei auswählen"
                dlg.Filter = "RKV-Konfiguration (*.sqldef;*.webdef)|*.sqldef;*.webdef|Alle Dateien (*.*)|*.*"
                dlg.CheckFileExists = True
                Dim current As String = ResolveFileName(pRKVConfig_MdbFullFileName)
                Try
                    If current <> "" AndAlso Directory.Exists(Path.GetDirectoryName(current)) Then
                        dlg.InitialDirectory = Path.GetDirectoryName(current)
                        dlg.FileName = Path.GetFileName(current)
                    End If
                Catch ex As Exception
                End Try
                If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then Return dlg.FileName
                Return pRKVConfig_MdbFullFileName
            End Using
        End Function

#End Region

#Region "Connection and SQL"

        Private Shared Sub CloseConnection()
            Try
                If pConnection IsNot Nothing Then pConnection.Dispose()
            Catch ex As Exception
            End Try
            pConnection = Nothing
        End Sub

        ''' <summary>Opens the connection when it is not open, with the session's sql_mode set to MSSQL, and a backslash a plain character as in SQL Server.</summary>
        Private Shared Function OpenConnection(ByVal ErrMsg As Boolean) As Boolean
            If isConnectionOpen Then Return True
            If pConnectionString = "" Then pConnectionString = getOleConnectionString(pRKVConfig_MdbFullFileName)
            If pConnectionString = "" Then
                If ErrMsg Then TORTERIOMessaging.MessageAdd("Keine Datenbank in der Konfigurationsdatei angegeben (" & pRKVConfig_MdbFullFileName & ")", "TORTERIO.RKV.RKVConfigDb.OpenConnection")
                Return False
            End If
            Try
                CloseConnection()
                pConnection = New MySqlConnection(pConnectionString)
                pConnection.Open()
                Using cmd As New MySqlCommand("SET SESSION sql_mode='MSSQL,NO_BACKSLASH_ESCAPES'", pConnection)
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                If ErrMsg Then TORTERIOMessaging.MessageAdd("Keine Verbindung zur Konfigurationsdatenbank", "TORTERIO.RKV.RKVConfigDb.OpenConnection", ex)
                CloseConnection()
                Return False
            End Try
        End Function

        ''' <summary>%SCHEMA% becomes the configured schema followed by a dot, or nothing without one.</summary>
        Private Shared Function ReplaceSchema(ByVal sql As String) As String
            Dim schema As String = If(RKVConfig_Schema, "").Trim
            Return sql.Replace("%SCHEMA%", If(schema = "", "", schema & "."))
        End Function

        ''' <summary>
        ''' SQL Server's "select top n ..." as MariaDB runs it: "select ... limit n", the limit at the end of
        ''' the (sub)query that holds it (before its closing parenthesis; quoted text is skipped).
        ''' </summary>
        Private Shared Function ReplaceTop(ByVal sql As String) As String
            Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(sql, "\bselect\s+top\s+(\d+)\s+", Text.RegularExpressions.RegexOptions.IgnoreCase)
            If Not m.Success Then Return sql
            Dim i As Integer = m.Index + m.Length
            Dim depth As Integer = 0
            Do While i < sql.Length AndAlso Not (sql(i) = ")"c AndAlso depth = 0)
                If sql(i) = "("c Then depth += 1
                If sql(i) = ")"c Then depth -= 1
                If sql(i) = "'"c Then i = If(sql.IndexOf("'"c, i + 1) < 0, sql.Length, sql.IndexOf("'"c, i + 1))
                i += 1
            Loop
            i = Math.Min(i, sql.Length)
            Return ReplaceTop(sql.Substring(0, m.Index) & "select " & sql.Substring(m.Index + m.Length, i - m.Index - m.Length) & " limit " & m.Groups(1).Value & sql.Substring(i))
        End Function

        ''' <summary>A command on the open connection; args are pairs of parameter name and value.</summary>
        Private Shared Function NewCommand(ByVal sql As String, ByVal args() As Object) As MySqlCommand
            Dim cmd As New MySqlCommand(ReplaceTop(ReplaceSchema(sql)), pConnection)
            If args IsNot Nothing Then
                For i As Integer = 0 To args.Length - 2 Step 2
                    cmd.Parameters.AddWithValue(CStr(args(i)), If(args(i + 1), DBNull.Value))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>
        ''' Runs a query and returns its rows; Nothing when it fails, which adds a message when ErrMsg.
        ''' </summary>
        Public Shared Function RunQuery(ByVal sql As String, Optional ByVal ErrMsg As Boolean = True) As DataTable
            Return Query(sql, ErrMsg)
        End Function

        Private Shared Function Query(ByVal sql As String, ByVal ErrMsg As Boolean, ParamArray args() As Object) As DataTable
            If Not OpenConnection(ErrMsg) Then Return Nothing
            Try
                Using cmd = NewCommand(sql, args)
                    Using rd = cmd.ExecuteReader()
                        Dim dt As New DataTable
                        dt.Load(rd)
                        Return dt
                    End Using
                End Using
            Catch ex As Exception
                If ErrMsg Then TORTERIOMessaging.MessageAdd("Fehler bei Datenbankabfrage: " & sql, "TORTERIO.RKV.RKVConfigDb.RunQuery", ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The first column of the first row; Nothing when there is none, it is NULL or the query
        ''' fails (with a message when ErrMsg).
        ''' </summary>
        Public Shared Function RunSkalar(ByVal sql As String, Optional ByVal ErrMsg As Boolean = True) As Object
            If Not OpenConnection(ErrMsg) Then Return Nothing
            Try
                Using cmd = NewCommand(sql, Nothing)
                    Dim res As Object = cmd.ExecuteScalar()
                    If res Is DBNull.Value Then Return Nothing
                    Return res
                End Using
            Catch ex As Exception
                If ErrMsg Then TORTERIOMessaging.MessageAdd("Fehler bei Datenbankabfrage: " & sql, "TORTERIO.RKV.RKVConfigDb.RunSkalar", ex)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Runs a statement and returns the number of rows it changed; -1 when it fails (with a
        ''' message when ErrMsg).
        ''' </summary>
        Public Shared Function RunNonQuery(ByVal sql As String, Optional ByVal ErrMsg As Boolean = True) As Integer
            Return NonQuery(sql, ErrMsg)
        End Function

        Private Shared Function NonQuery(ByVal sql As String, ByVal ErrMsg As Boolean, ParamArray args() As Object) As Integer
            If Not OpenConnection(ErrMsg) Then Return -1
            Try
                Using cmd = NewCommand(sql, args)
                    Return cmd.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                If ErrMsg Then TORTERIOMessaging.MessageAdd("Fehler bei Datenbankänderung: " & sql, "TORTERIO.RKV.RKVConfigDb.RunNonQuery", ex)
                Return -1
            End Try
        End Function

        Private Shared Function Txt(ByVal row As DataRow, ByVal col As String) As String
            If row.IsNull(col) Then Return ""
            Return CStr(row(col))
        End Function

        Private Shared Function Int(ByVal row As DataRow, ByVal col As String) As Integer
            If row.IsNull(col) Then Return 0
            Return CInt(row(col))
        End Function

#End Region

#Region "Configuration tables"

        ''' <summary>The configurations by name; Nothing when the query fails.</summary>
        Public Shared Function getConfigNames() As List(Of RKVBase.RKVConfigItem)
            Dim dt As DataTable = Query("SELECT CONFIG_ID, CONFIG_NAME, EXPORT_DWF_BLOCKNAME, EXPORT_DWF_BLOCKLAYER, EXECUTE_ADDFUNC_IDS FROM %SCHEMA%T_CONFIG ORDER BY CONFIG_NAME", True)
            If dt Is Nothing Then Return Nothing
            Dim res As New List(Of RKVBase.RKVConfigItem)
            For Each row As DataRow In dt.Rows
                res.Add(New RKVBase.RKVConfigItem With {.ConfigID = Int(row, "CONFIG_ID"), .ConfigName = Txt(row, "CONFIG_NAME"),
                        .ExportDwfBlockName = Txt(row, "EXPORT_DWF_BLOCKNAME"), .ExportDwfBlockLayer = Txt(row, "EXPORT_DWF_BLOCKLAYER"),
                        .Execute_AddFuncIDs = Txt(row, "EXECUTE_ADDFUNC_IDS")})
            Next
            Return res
        End Function

        ''' <summary>
        ''' The trades of a configuration, ordered by group and then by their sort number, as the
        ''' tree expects; Nothing when the query fails.
        ''' </summary>
        Public Shared Function getGewerkItems(ByVal ConfigID As Integer) As List(Of RKVBase.RKVGewerkItem)
            Dim dt As DataTable = Query("SELECT * FROM %SCHEMA%T_CONFIG_GEWERK WHERE CONFIG_ID = @ConfigID ORDER BY GEWERK_OBERGRUPPE, SORT_NR, GEWERK_UNTERGRUPPE", True, "@ConfigID", ConfigID)
            If dt Is Nothing Then Return Nothing
            Dim res As New List(Of RKVBase.RKVGewerkItem)
            For Each row As DataRow In dt.Rows
                res.Add(New RKVBase.RKVGewerkItem With {.CfgID = Int(row, "CFG_ID"), .ConfigID = Int(row, "CONFIG_ID"), .GewerkID = Int(row, "GEWERK_ID"),
                        .GewerkObergruppe = Txt(row, "GEWERK_OBERGRUPPE"), .GewerkUntergruppe = Txt(row, "GEWERK_UNTERGRUPPE"),
                        .ObjectType = Txt(row, "OBJECT_TYPE"), .LayerNames = Txt(row, "LAYER_NAMES"), .BlockNames = Txt(row, "BLOCK_NAMES"),
                        .AttTagID = Txt(row, "ATT_TAG_ID"), .AttTags = Txt(row, "ATT_TAGS")})
            Next
            Return res
        End Function

        ''' <summary>
        ''' The translations of attribute texts: each translation under its source text as key
        ''' (keys ignore case; the first of repeated keys wins); Nothing when the query fails.
        ''' </summary>
        Public Shared Function getAttTranslateStrings() As Collection
            Dim dt As DataTable = Query("SELECT ATT_TEXT, ATT_TRANSLATION FROM %SCHEMA%T_ATT_TRANSLATE ORDER BY ATT_TEXT", True)
            If dt Is Nothing Then Return Nothing
            Dim res As New Collection
            For Each row As DataRow In dt.Rows
                Dim key As String = Txt(row, "ATT_TEXT")
                If key <> "" AndAlso Not res.Contains(key) Then res.Add(Txt(row, "ATT_TRANSLATION"), key)
            Next
            Return res
        End Function

        ''' <summary>The checks of attribute values; Nothing when the query fails.</summary>
        Public Shared Function getCheckAttValueItems() As List(Of RKVBase.RKVCheckAttValueItem)
            Dim dt As DataTable = Query("SELECT GEWERK_ID, ATT_TAG, VALUE_PATTERN, ERR_TEXT FROM %SCHEMA%T_CHECK_ATT_VALUE ORDER BY GEWERK_ID, ATT_TAG", True)
            If dt Is Nothing Then Return Nothing
            Dim res As New List(Of RKVBase.RKVCheckAttValueItem)
            For Each row As DataRow In dt.Rows
                res.Add(New RKVBase.RKVCheckAttValueItem With {.GewerkID = Int(row, "GEWERK_ID"), .AttTag = Txt(row, "ATT_TAG"),
                        .ValuePattern = Txt(row, "VALUE_PATTERN"), .ErrText = Txt(row, "ERR_TEXT")})
            Next
            Return res
        End Function

        Private Const AddFuncSelect As String = "SELECT ADDFUNC_ID, CONFIG_ID, FUNC_BEZ, FUNC_NAME, FUNC_PARAM FROM %SCHEMA%T_ADDFUNC "

        Private Shared Function AddFuncItems(ByVal dt As DataTable) As List(Of RKVBase.RKVAddFuncItem)
            If dt Is Nothing Then Return Nothing
            Dim res As New List(Of RKVBase.RKVAddFuncItem)
            For Each row As DataRow In dt.Rows
                res.Add(New RKVBase.RKVAddFuncItem With {.AddFuncID = Int(row, "ADDFUNC_ID"), .ConfigID = Int(row, "CONFIG_ID"),
                        .FuncBez = Txt(row, "FUNC_BEZ"), .FuncName = Txt(row, "FUNC_NAME"), .FuncParam = Txt(row, "FUNC_PARAM")})
            Next
            Return res
        End Function

        ''' <summary>The additional functions of a configuration; Nothing when the query fails.</summary>
        Public Shared Function getAddFuncItems(ByVal ConfigID As Integer) As List(Of RKVBase.RKVAddFuncItem)
            Return AddFuncItems(Query(AddFuncSelect & "WHERE CONFIG_ID = @ConfigID ORDER BY SORT_NR, ADDFUNC_ID", True, "@ConfigID", ConfigID))
        End Function

        ''' <summary>The additional function with that ID; Nothing when there is none.</summary>
        Friend Shared Function getAddFuncItemByID(ByVal AddFuncID As Integer) As RKVBase.RKVAddFuncItem
            Dim res = AddFuncItems(Query(AddFuncSelect & "WHERE ADDFUNC_ID = @ID", True, "@ID", AddFuncID))
            If res Is Nothing OrElse res.Count = 0 Then Return Nothing
            Return res(0)
        End Function

#End Region

#Region "End dates of the result tables"

        ''' <summary>The result tables whose rows carry DWG_NAME, GEWERK_ID and END_DATE.</summary>
        Private Shared Function ResultTables(ByVal WithGeomTable As Boolean) As List(Of String)
            Dim res As New List(Of String) From {"T_ITEMS_AREA", "T_ITEMS_POINT", "T_ITEMS_LINE", "T_ITEMS_DRAWING_REF"}
            If WithGeomTable Then res.Add("T_ITEMS_GEOM")
            Return res
        End Function

        Private Shared Function GewerkIDList(ByVal GewerkItems As List(Of RKVBase.RKVGewerkItem)) As String
            Dim ids As New List(Of String)
            If GewerkItems IsNot Nothing Then
                For Each g In GewerkItems
                    If g IsNot Nothing AndAlso Not ids.Contains(g.GewerkID.ToString) Then ids.Add(g.GewerkID.ToString)
                Next
            End If
            Return String.Join(",", ids)
        End Function

        ''' <summary>The end date that marks rows of a running import until setEndDatesUpdate.</summary>
        Public Const EndDateTemp As String = "TEMP"

        ''' <summary>
        ''' Before the new rows of a drawing are saved, marks its current rows (END_DATE empty) of the
        ''' re-imported trades with the temporary end date. True when every table was updated.
        ''' </summary>
        Public Shared Function setEndDatesTEMP(ByVal DwgName As String, ByVal GewerkItems As List(Of RKVBase.RKVGewerkItem), ByVal WithGeomTable As Boolean) As Boolean
            Dim ids As String = GewerkIDList(GewerkItems)
            If ids = "" Then Return True
            Dim ok As Boolean = True
            For Each t In ResultTables(WithGeomTable)
                ok = NonQuery("UPDATE %SCHEMA%" & t & " SET END_DATE = @Temp WHERE DWG_NAME = @Dwg AND END_DATE = '' AND GEWERK_ID IN (" & ids & ")",
                              True, "@Temp", EndDateTemp, "@Dwg", DwgName) >= 0 AndAlso ok
            Next
            Return ok
        End Function

        ''' <summary>
        ''' After the new rows are saved, ends the rows still carrying the temporary end date (the
        ''' objects no longer in the drawing) with today's date (yyyyMMdd). True when every table was
        ''' updated.
        ''' </summary>
        Public Shared Function setEndDatesUpdate(ByVal DwgName As String, ByVal GewerkItems As List(Of RKVBase.RKVGewerkItem), ByVal WithGeomTable As Boolean) As Boolean
            Dim ids As String = GewerkIDList(GewerkItems)
            If ids = "" Then Return True
            Dim ok As Boolean = True
            For Each t In ResultTables(WithGeomTable)
                ok = NonQuery("UPDATE %SCHEMA%" & t & " SET END_DATE = @Today WHERE DWG_NAME = @Dwg AND END_DATE = @Temp AND GEWERK_ID IN (" & ids & ")",
                              True, "@Today", Now.ToString("yyyyMMdd"), "@Dwg", DwgName, "@Temp", EndDateTemp) >= 0 AndAlso ok
            Next
            Return ok
        End Function

#End Region

    End Class

End Namespace
