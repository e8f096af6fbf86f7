' STAND-IN, for this machine only: it replaces the Microsoft Access engine (System.Data.OleDb),
' Microsoft SQL Server (System.Data.SqlClient) and an Oracle server (System.Data.OracleClient),
' none of which this machine has. StandInProviders.config registers it and names it as the
' provider of the ACCESS, SQL and ORACLE source types. Every statement is handed on to SQLite
' through Microsoft.Data.Sqlite:
' - Access: the .accdb/.mdb file itself is opened as a SQLite database; a CSV folder
'   (Extended Properties text) is loaded into memory, each .csv file a table named after the
'   file, its header row the columns.
' - SQL Server and Oracle: one SQLite file a database, named after it (Initial Catalog, or the
'   part of Data Source after "/"), in a StandInServers folder beside this assembly. User and
'   password are not checked.

Public NotInheritable Class StandInFactory
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New StandInFactory

    Public Overrides Function CreateConnection() As DbConnection
        Return New StandInConnection
    End Function

End Class

Public Class StandInConnection
    Inherits DbConnection

    Private ReadOnly inner As New SqliteConnection
    Private sConnectionString As String = ""

    Public Overrides Property ConnectionString As String
        Get
            Return sConnectionString
        End Get
        Set(value As String)
            sConnectionString = value
        End Set
    End Property

    Public Overrides ReadOnly Property Database As String
        Get
            Return inner.Database
        End Get
    End Property

    Public Overrides ReadOnly Property DataSource As String
        Get
            Return inner.DataSource
        End Get
    End Property

    Public Overrides ReadOnly Property ServerVersion As String
        Get
            Return inner.ServerVersion
        End Get
    End Property

    Public Overrides ReadOnly Property State As ConnectionState
        Get
            Return inner.State
        End Get
    End Property

    Public Overrides Sub ChangeDatabase(databaseName As String)
        inner.ChangeDatabase(databaseName)
    End Sub

    Public Overrides Sub Close()
        inner.Close()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then inner.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
        Return inner.BeginTransaction(isolationLevel)
    End Function

    Protected Overrides Function CreateDbCommand() As DbCommand
        Return inner.CreateCommand()
    End Function

    Public Overrides Sub Open()
        Dim cs As New DbConnectionStringBuilder With {.ConnectionString = sConnectionString}
        Dim sSource As String = CStr(cs("Data Source")).Replace("\", IO.Path.DirectorySeparatorChar)
        If cs.ContainsKey("Provider") Then
            If cs.ContainsKey("Extended Properties") AndAlso CStr(cs("Extended Properties")).ToLower.StartsWith("text") Then
                inner.ConnectionString = "Data Source=:memory:"
                inner.Open()
                For Each sCsv As String In IO.Directory.GetFiles(sSource, "*.csv")
                    LoadCsv(sCsv)
                Next
                Return
            End If
            inner.ConnectionString = New SqliteConnectionStringBuilder With {.DataSource = sSource, .Mode = SqliteOpenMode.ReadWrite}.ConnectionString
        Else
            Dim sDatabase As String = sSource.Substring(sSource.IndexOf("/") + 1)
            If cs.ContainsKey("Initial Catalog") Then sDatabase = CStr(cs("Initial Catalog"))
            Dim sServers As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(StandInConnection).Assembly.Location), "StandInServers")
            IO.Directory.CreateDirectory(sServers)
            inner.ConnectionString = New SqliteConnectionStringBuilder With {.DataSource = IO.Path.Combine(sServers, sDatabase & ".sqlite")}.ConnectionString
        End If
        inner.Open()
    End Sub

    Private Sub LoadCsv(sCsv As String)
        Dim sLines As String() = IO.File.ReadAllLines(sCsv)
        If sLines.Length = 0 Then Return
        Dim sTable As String = """" & IO.Path.GetFileName(sCsv) & """"
        Dim sColumns As String() = SplitCsvLine(sLines(0))
        Using cmd As SqliteCommand = inner.CreateCommand()
            cmd.CommandText = "CREATE TABLE " & sTable & " (" & String.Join(",", sColumns.Select(Function(c) """" & c & """")) & ")"
            cmd.ExecuteNonQuery()
            cmd.CommandText = "INSERT INTO " & sTable & " VALUES (" & String.Join(",", sColumns.Select(Function(c, i) "@p" & i)) & ")"
            For Each sLine As String In sLines.Skip(1).Where(Function(l) l.Trim <> "")
                Dim sValues As String() = SplitCsvLine(sLine)
                cmd.Parameters.Clear()
                For i As Integer = 0 To sColumns.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(i < sValues.Length, sValues(i), CObj(DBNull.Value)))
                Next
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub

    Private Shared Function SplitCsvLine(sLine As String) As String()
        Return sLine.Split(","c).Select(Function(v) v.Trim().Trim(""""c)).ToArray()
    End Function

End Class
