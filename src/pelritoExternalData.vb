Namespace pelritoExternalData

    ''' <summary>
    ''' The desktop's external data sources: their definitions in K-Sources.txt, the queries in
    ''' K-Queries.txt, and one ADO.NET connection per source type, opened through the provider
    ''' factory registered under that type's invariant name, or the one appSettings names for it.
    ''' </summary>
    Public Class DesktopExternalDataSource

        ''' <summary>
        ''' The path is rebuilt on every call rather than cached, so it always follows the folder
        ''' GetMyDaldarixDesktopDataFolder returns at that moment.
        ''' </summary>
        Private Shared Function SourcesFile() As String
            Return GetMyDaldarixDesktopDataFolder() & "\K-Sources.txt"
        End Function

        Private Shared Function QueriesFile() As String
            Return GetMyDaldarixDesktopDataFolder() & "\K-Queries.txt"
        End Function

        ''' <summary>
        ''' Each record runs from "{" to the next "}", one NAME:"value" field a line.
        ''' </summary>
        Private Shared Function ReadRecords(ByVal sText As String) As List(Of String)
            ' Each record keeps its braces, and text between records, such as the "," separators,
            ' is skipped. For example, "{A}," & "{B}," gives "{A}" and "{B}". Empty text gives an
            ' empty list, and a final "{" with no "}" after it is dropped.
            Dim lRecords As New List(Of String)
            Dim iStart As Integer = sText.IndexOf("{")
            While iStart >= 0
                Dim iEnd As Integer = sText.IndexOf("}", iStart)
                If iEnd = -1 Then Exit While
                lRecords.Add(sText.Substring(iStart, iEnd - iStart + 1))
                ' The search starts at the "}" just found, which can never match "{", so the next
                ' record begins after the current one ends.
                iStart = sText.IndexOf("{", iEnd)
            End While
            Return lRecords
        End Function

        Private Shared Function FindRecord(ByVal sText As String, ByVal sKeyField As String, ByVal sKey As String) As String
            ' Returns Nothing when no record's key field equals sKey, and callers test for that
            ' with Is Nothing. When several records match, the first in file order wins.
            Return ReadRecords(sText).FirstOrDefault(Function(r) ExtractJSONfield(sKeyField, r) = sKey)
        End Function

        ''' <summary>
        ''' Replaces the record whose key field holds sKey in place, or appends sRecord and its
        ''' terminator; the other records stay as they are.
        ''' </summary>
        Private Shared Sub SaveRecord(ByVal sFile As String, ByVal sKeyField As String, ByVal sKey As String, ByVal sRecord As String, ByVal sTerminator As String)
            ' The whole file is read and rewritten, so the record order and every other record's
            ' text are kept as they were.
            Dim sText As String = ReadCompleteFile(sFile)
            Dim sOld As String = FindRecord(sText, sKeyField, sKey)
            If sOld Is Nothing Then
                ' A new record goes at the end with the caller's terminator: "," and a newline for
                ' sources, a blank line for queries.
                sText = sText & sRecord & sTerminator
            Else
                ' The found record's own text locates it. The replacement is spliced between the
                ' text before and after it, so the old record's terminator stays and none is
                ' added. For example, "{A},{B}," with B replaced by "{B2}" becomes "{A},{B2},".
                Dim iOld As Integer = sText.IndexOf(sOld)
                sText = sText.Substring(0, iOld) & sRecord & sText.Substring(iOld + sOld.Length)
            End If
            Call WriteCompleteFile(sFile, sText)
        End Sub

        ''' <summary>
        ''' The sources file is read again on each lookup, so a source saved just before is found
        ''' without any reload.
        ''' </summary>
        Private Shared Function FindSource(ByVal sSourceName As String) As String
            Return FindRecord(ReadCompleteFile(SourcesFile()), "CLASS", sSourceName)
        End Function

        Public Function GetListOfExternalSources() As List(Of String)
            ' One CLASS value per record, in file order; this is the list of source names.
            Return ReadRecords(ReadCompleteFile(SourcesFile())).Select(Function(r) ExtractJSONfield("CLASS", r)).ToList
        End Function

        ''' <summary>
        ''' The ByRef values are only set when the source is found. On False they keep whatever the
        ''' caller passed in.
        ''' </summary>
        Public Function GetIndividualSourceDetails(ByVal sSourceName As String, ByRef sType As String, ByRef sSource As String, ByRef sTable As String, ByRef sFOIDfield As String, ByRef sGeometries As String) As Boolean
            Dim sRecord As String = FindSource(sSourceName)
            If sRecord Is Nothing Then Return False
            sType = ExtractJSONfield("SOURCETYPE", sRecord)
            sSource = ExtractJSONfield("SOURCEFILE", sRecord)
            sTable = ExtractJSONfield("SOURCETABLE", sRecord)
            sFOIDfield = ExtractJSONfield("SOURCEFOID", sRecord)
            sGeometries = ExtractJSONfield("SOURCEGEOMETRY", sRecord)
            Return True
        End Function

        Public Function GetIndividualSourceHistoryDetails(ByVal sSourceName As String, ByRef sHistory As String, ByRef sInspection As String) As Boolean
            Dim sRecord As String = FindSource(sSourceName)
            ' Records written by SaveConnectionDetails always hold SOURCEHISTORY, even when it is
            ' empty. For a record without it, this returns False and the caller's history and
            ' inspection values are left untouched.
            If sRecord Is Nothing OrElse sRecord.Contains("SOURCEHISTORY:") = False Then Return False
            sHistory = ExtractJSONfield("SOURCEHISTORY", sRecord)
            sInspection = ExtractJSONfield("SOURCEINSPECTION", sRecord)
            Return True
        End Function

        Public Sub SaveConnectionDetails(ByVal sSourceName As String, ByVal sType As String, ByVal sSource As String, ByVal sTable As String, ByVal sFOIDfield As String, ByVal sGeometries As String, ByVal sHistory As String, ByVal sInspection As String)
            ' Builds "{", then one NAME:"value", line per field in the array's order, then "}".
            ' For example, the first field line is CLASS:"Trees",. Values are written exactly as
            ' given.
            Dim sRecord As String = "{" & Environment.NewLine
            Dim sFields As String(,) = {{"CLASS", sSourceName}, {"SOURCETYPE", sType}, {"SOURCEFILE", sSource}, {"SOURCETABLE", sTable},
                                        {"SOURCEFOID", sFOIDfield}, {"SOURCEGEOMETRY", sGeometries}, {"SOURCEHISTORY", sHistory}, {"SOURCEINSPECTION", sInspection}}
            For i As Integer = 0 To sFields.GetLength(0) - 1
                sRecord = sRecord & sFields(i, 0) & ":""" & sFields(i, 1) & """," & Environment.NewLine
            Next
            sRecord = sRecord & "}"
            ' CLASS is the key, so saving under an existing name replaces that record in place,
            ' and only a new name appends one.
            Call SaveRecord(SourcesFile(), "CLASS", sSourceName, sRecord, "," & Environment.NewLine)
        End Sub

        Public Sub SaveUpdatedQuery(ByVal sQueryName As String, ByVal sDefinition As String)
            ' TrimEnd strips the definition's trailing blank lines so the record ends at its "}".
            ' A replacement then keeps the old blank lines that follow it, and a new record gets
            ' exactly one blank line after it.
            Call SaveRecord(QueriesFile(), "NAME", sQueryName, sDefinition.TrimEnd(), Environment.NewLine & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' The record count of the source's table, or -1 with the reason in sMessage.
        ''' </summary>
        Public Function PerformConnectionTest(ByVal sSourceName As String, ByRef sMessage As String) As Integer
            ' The checks run in order: unknown name, then the Esri type, then the count query.
            ' sMessage is only written on a failure.
            Dim sRecord As String = FindSource(sSourceName)
            If sRecord Is Nothing Then
                sMessage = "Unknown source " & sSourceName
                Return -1
            End If
            If ExtractJSONfield("SOURCETYPE", sRecord) = "ESRI" Then
                sMessage = "Esri sources have no connection test"
                Return -1
            End If
            Try
                ' The stored table name goes into the query as written, for example "[trees.csv]"
                ' or "public.trees". Any failure, from opening the connection as well as from the
                ' query, is caught below.
                Dim dt As DataTable = RunQuery(sRecord, "SELECT COUNT(*) FROM " & ExtractJSONfield("SOURCETABLE", sRecord))
                ' COUNT(*) comes back in whatever numeric type the provider uses (SQLite gives
                ' Int64), so it is converted. A CSV file with a header and two data lines gives 2.
                Return Convert.ToInt32(dt.Rows(0)(0))
            Catch ex As Exception
                sMessage = ex.Message
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Runs sql on the source's database; a failure is thrown to the caller.
        ''' </summary>
        Public Function SimpleQueryWithResults(ByVal sSourceName As String, ByVal sql As String) As DataTable
            ' Unlike PerformConnectionTest, errors reach the caller here. An ESRI source fails in
            ' OpenConnection with NotSupportedException.
            Dim sRecord As String = FindSource(sSourceName)
            If sRecord Is Nothing Then Throw New ArgumentException("Unknown source " & sSourceName)
            Return RunQuery(sRecord, sql)
        End Function

        ''' <summary>
        ''' A new connection is opened for each query and disposed when it ends, so nothing is
        ''' shared between calls. Load reads every row before disposal, so the table stays usable. A
        ''' statement that returns no rows, such as CREATE TABLE, gives an empty table.
        ''' </summary>
        Private Shared Function RunQuery(ByVal sRecord As String, ByVal sql As String) As DataTable
            Dim dt As New DataTable
            Using conn As Common.DbConnection = OpenConnection(sRecord)
                Using cmd As Common.DbCommand = conn.CreateCommand()
                    cmd.CommandText = sql
                    Using reader As Common.DbDataReader = cmd.ExecuteReader()
                        dt.Load(reader)
                    End Using
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>
        ''' SOURCEFILE is stored with the "&lt;DESKTOPDATA&gt;" marker. For example,
        ''' "&lt;DESKTOPDATA&gt;\DBs\Trees.accdb" becomes the current desktop data folder &amp;
        ''' "\DBs\Trees.accdb".
        ''' </summary>
        Private Shared Function LocalFile(ByVal sFile As String) As String
            Return sFile.Replace("<DESKTOPDATA>", GetMyDaldarixDesktopDataFolder())
        End Function

        Private Shared Function OpenConnection(ByVal sRecord As String) As Common.DbConnection
            Dim sType As String = ExtractJSONfield("SOURCETYPE", sRecord)
            Dim sSource As String = ExtractJSONfield("SOURCEFILE", sRecord)
            ' Connection files hold "server;database;user;password".
            Dim sDetails As New Lazy(Of String)(Function() ReadCompleteFile(sSource))
            ' Detail(i) is the i-th ";" field counted from 0. For "localhost;K-Assets;sa;secret",
            ' Detail(1) is "K-Assets" and Detail(3) is "secret".
            Dim Detail = Function(iField As Integer) getCSVField(iField, sDetails.Value, ";")
            Dim sInvariant As String
            ' The builder takes any keys, so each case writes the key names its own provider
            ' expects. ConnectionString joins them as key=value pairs, quoting where needed.
            Dim cs As New Common.DbConnectionStringBuilder
            Select Case sType
                Case "ACCESS"
                    sInvariant = "System.Data.OleDb"
                    Dim sFile As String = LocalFile(sSource)
                    cs("Provider") = "Microsoft.ACE.OLEDB.12.0"
                    ' The test ignores case, so ".CSV" counts as well.
                    If sFile.ToLower.EndsWith(".csv") Then
                        ' The text driver reads the folder; each file in it is a table, e.g. [trees.csv].
                        cs("Data Source") = IO.Path.GetDirectoryName(sFile.Replace("\", IO.Path.DirectorySeparatorChar))
                        cs("Extended Properties") = "text;HDR=Yes;FMT=Delimited"
                    Else
                        cs("Data Source") = sFile
                    End If
                Case "SQL"
                    sInvariant = "System.Data.SqlClient"
                    cs("Data Source") = Detail(0)
                    cs("Initial Catalog") = Detail(1)
                    cs("User ID") = Detail(2)
                    cs("Password") = Detail(3)
                Case "ORACLE"
                    sInvariant = "System.Data.OracleClient"
                    ' Oracle takes "server/database" in Data Source. For example, "dbhost;ORCL"
                    ' gives "dbhost/ORCL".
                    cs("Data Source") = Detail(0) & "/" & Detail(1)
                    cs("User ID") = Detail(2)
                    cs("Password") = Detail(3)
                Case "POSTGIS"
                    sInvariant = "Npgsql"
                    cs("Host") = Detail(0)
                    cs("Database") = Detail(1)
                    cs("Username") = Detail(2)
                    cs("Password") = Detail(3)
                Case "SQLITE"
                    sInvariant = "Microsoft.Data.Sqlite"
                    ' The native library does not see MONO_IOMAP, so the separators are turned here.
                    cs("Data Source") = LocalFile(sSource).Replace("\", IO.Path.DirectorySeparatorChar)
                    ' ReadWrite opens an existing file without creating it, so a missing database
                    ' makes Open fail and no empty file is left behind.
                    cs("Mode") = "ReadWrite"
                Case Else
                    ' ESRI and any unrecognised type end here. PerformConnectionTest checks for
                    ' ESRI before this point and so never gets here for it.
                    Throw New NotSupportedException(sType & " sources have no connection")
            End Select
            ' A machine may name another provider for a type in the program's appSettings, as the
            ' stand-ins of stubs/ do where a type's engine is missing.
            If Configuration.ConfigurationManager.AppSettings(sType) <> "" Then sInvariant = Configuration.ConfigurationManager.AppSettings(sType)
            ' GetFactory throws when nothing is registered under the name. That exception reaches
            ' RunQuery's caller, or becomes the message in PerformConnectionTest.
            Dim conn As Common.DbConnection = Common.DbProviderFactories.GetFactory(sInvariant).CreateConnection()
            conn.ConnectionString = cs.ConnectionString
            ' The connection is returned open, and the caller owns it and disposes it, as
            ' RunQuery's Using does.
            conn.Open()
            If sType = "SQLITE" Then
                ' SpatiaLite gives CreateTable its AddGeometryColumn.
                DirectCast(conn, Microsoft.Data.Sqlite.SqliteConnection).EnableExtensions(True)
                Using cmd As Common.DbCommand = conn.CreateCommand()
                    ' The extension is loaded only after Open and EnableExtensions, because SQLite
                    ' rejects load_extension until extensions are enabled on the open connection.
                    cmd.CommandText = "SELECT load_extension('mod_spatialite')"
                    cmd.ExecuteNonQuery()
                End Using
            End If
            Return conn
        End Function

    End Class

End Namespace
