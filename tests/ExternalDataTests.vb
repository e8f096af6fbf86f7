''' <summary>
''' Drives DesktopExternalDataSource through sources saved with the manager form. SaveSource fills
''' in the name, the type index and the file box matching that index, then saves. On success,
''' connection tests return row counts: a CSV folder read as Access counts its two data lines, and
''' SQL and Oracle each reach a uniquely named database through a connection file, which is filled
''' by SimpleQueryWithResults and deleted afterwards. PostGIS counts a local table. A missing table,
''' a missing SQLite file (left uncreated), an Esri source and an unknown name each give -1 with a
''' reason, and SimpleQueryWithResults throws on bad SQL. A query saved twice replaces its own
''' record, keeping the order.
''' </summary>
Public Class ExternalDataTests
    Inherits Sandbox

    Private ReadOnly DS As New pelritoExternalData.DesktopExternalDataSource

    ''' <summary>Defines a source through the form, as a user does, and saves it.</summary>
    Private Sub SaveSource(frm As frmSourceManager, sName As String, iType As Integer, sFile As String, sTable As String)
        frm.cboDataSources.SelectedItem = "<New Source>"
        frm.txtNewSource.Text = sName
        frm.cboSourceType.SelectedIndex = iType
        Dim txtFile As TextBox() = {frm.txtMDB, frm.txtSQLconnection, frm.txtMXD, frm.txtPostGISconnection, frm.txtOracleConnection, frm.txtSQLite}
        txtFile(iType).Text = sFile
        frm.txtTable.Text = sTable
        frm.btnSave.PerformClick()
    End Sub

    Private Function Test(sSourceName As String, ByRef sMessage As String) As Integer
        Return DS.PerformConnectionTest(sSourceName, sMessage)
    End Function

    <Fact>
    Public Sub AnAccessCsvSourceCountsTheFileRows()
        Dim frm = Shown(Of frmSourceManager)()
        IO.File.WriteAllText(DesktopData & "/trees.csv", "FOID,X,Y" & vbLf & "T1,1,2" & vbLf & "T2,3,4" & vbLf)
        SaveSource(frm, "CsvTrees", 0, DesktopData & "\trees.csv", "[trees.csv]")
        Assert.Contains("SOURCEFILE:""<DESKTOPDATA>\trees.csv"",", IO.File.ReadAllText(DesktopData & "/K-Sources.txt"))
        Assert.Equal(2, Test("CsvTrees", ""))
    End Sub

    <Fact>
    Public Sub SqlAndOracleSourcesReachTheirDatabaseThroughTheConnectionFile()
        Dim frm = Shown(Of frmSourceManager)()
        For Each iType As Integer In {1, 4}
            Dim sDatabase As String = "K-Assets-" & Guid.NewGuid().ToString("N")
            IO.File.WriteAllText(DesktopData & "/Assets.connection", "localhost;" & sDatabase & ";sa;secret")
            SaveSource(frm, "Assets" & iType, iType, DesktopData & "\Assets.connection", "Ktree")
            DS.SimpleQueryWithResults("Assets" & iType, "CREATE TABLE Ktree (uKey INTEGER PRIMARY KEY)")
            DS.SimpleQueryWithResults("Assets" & iType, "INSERT INTO Ktree DEFAULT VALUES")
            DS.SimpleQueryWithResults("Assets" & iType, "INSERT INTO Ktree DEFAULT VALUES")
            Assert.Equal(2, Test("Assets" & iType, ""))
            IO.File.Delete(IO.Path.Combine(pelritoUtils.getAppPath(), "StandInServers", sDatabase & ".sqlite"))
        Next
    End Sub

    <Fact>
    Public Sub APostGISSourceCountsOnTheLocalServer()
        Dim frm = Shown(Of frmSourceManager)()
        IO.File.WriteAllText(DesktopData & "/local.postgisconnection", "localhost;daltetia;daltetia;daltetia")
        SaveSource(frm, "PostGIS trees", 3, DesktopData & "\local.postgisconnection", "public.trees")
        Dim sMessage As String = ""
        Assert.Equal(3, Test("PostGIS trees", sMessage))
    End Sub

    <Fact>
    Public Sub AFailedTestGivesTheReason()
        Dim frm = Shown(Of frmSourceManager)()
        Dim sMessage As String = ""
        SaveSource(frm, "NoTable", 5, "", "nosuch")
        CallPrivate(frm, "CopyBlankDB", "NoTable", ".sqlite")
        frm.btnSave.PerformClick()
        Assert.Equal(-1, Test("NoTable", sMessage))
        Assert.Contains("no such table: nosuch", sMessage)

        SaveSource(frm, "NoFile", 5, DesktopData & "\DBs\Missing.sqlite", "trees")
        Assert.Equal(-1, Test("NoFile", sMessage))
        Assert.False(IO.File.Exists(DesktopData & "/DBs/Missing.sqlite"))

        SaveSource(frm, "Esri", 2, DesktopData & "\trees.mxd", "trees")
        Assert.Equal(-1, Test("Esri", sMessage))
        Assert.Contains("Esri", sMessage)

        Assert.Equal(-1, Test("Nobody", sMessage))
        Assert.Contains("Nobody", sMessage)
        Assert.ThrowsAny(Of Exception)(Function() DS.SimpleQueryWithResults("NoTable", "SELEC 1"))
    End Sub

    <Fact>
    Public Sub AQuerySavedAgainReplacesItsRecord()
        IO.Directory.CreateDirectory(DesktopData)
        Dim Query = Function(sName As String, sSql As String) "{" & vbLf & "NAME:""" & sName & """," & vbLf & "QUERY:""" & sSql & """," & vbLf & "}" & vbLf & vbLf
        DS.SaveUpdatedQuery("All Trees", Query("All Trees", "SELECT * FROM Trees"))
        DS.SaveUpdatedQuery("All Pipes", Query("All Pipes", "SELECT * FROM Pipes"))
        DS.SaveUpdatedQuery("All Trees", Query("All Trees", "SELECT FOID,X,Y,* FROM Trees"))
        Assert.Equal(Query("All Trees", "SELECT FOID,X,Y,* FROM Trees") & Query("All Pipes", "SELECT * FROM Pipes"), IO.File.ReadAllText(DesktopData & "/K-Queries.txt"))
    End Sub

End Class
