''' <summary>
''' Tests table creation in the source manager from start to finish. Each test writes a form
''' definition under the sandbox Forms folder and opens the manager on a new source for that form.
''' It then calls the private steps CopyBlankDB, SaveConnection and CreateTable through reflection,
''' in that order. Finally it checks the created schema, the source and query files, and a
''' connection test. Columns reads a table's schema back through the same external data source that
''' the program uses.
''' </summary>
Public Class CreateTableTests
    Inherits Sandbox

    Private ReadOnly DS As New pelritoExternalData.DesktopExternalDataSource

    ''' <summary>"&lt;New Source&gt;", the form definition picked from the list, then the type.</summary>
    Private Function NewSourceFromForm(sForm As String, sDefinition As String, iType As Integer) As frmSourceManager
        IO.Directory.CreateDirectory(Root & "/Forms")
        IO.File.WriteAllText(Root & "/Forms/" & sForm & ".JSN", sDefinition)
        Dim frm = Shown(Of frmSourceManager)()
        frm.cboDataSources.SelectedItem = "<New Source>"
        frm.lstExistingFeatures.SelectedItem = sForm
        frm.cboSourceType.SelectedIndex = iType
        Return frm
    End Function

    Private Function Columns(sSource As String, sTable As String) As String()
        Return DS.SimpleQueryWithResults(sSource, "PRAGMA table_info(" & sTable & ")").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name")) & " " & CStr(r("type"))).ToArray
    End Function

    <Fact>
    Public Sub ASqliteTableGetsItsFieldsAndASpatialColumn()
        Dim frm = NewSourceFromForm("Pipes", "FeatureType:""Linear""," & vbLf &
            "FieldName:""PipeRef"",FieldType:""TEXT"",FieldLength:""20"",FieldDecimals:""0""," & vbLf &
            "FieldName:""Diameter"",FieldType:""NUMERIC"",FieldLength:""6"",FieldDecimals:""2""," & vbLf &
            "FieldName:""Laid On"",FieldType:""DATE/TIME"",FieldLength:""0"",FieldDecimals:""0""," & vbLf &
            "FieldName:""Photo"",FieldType:""PHOTO"",FieldLength:""0"",FieldDecimals:""0""," & vbLf, 5)
        Assert.Equal("AsText(the_geom)", frm.txtGEOMfields.Text)
        CallPrivate(frm, "CopyBlankDB", "Pipes", ".sqlite")
        Assert.Equal(DesktopData & "\DBs\Pipes.sqlite", frm.txtSQLite.Text)
        CallPrivate(frm, "SaveConnection", "Pipes")
        CallPrivate(frm, "CreateTable", "Pipes")

        ' FOID comes first, then the geometry column, then the form's fields in definition order:
        ' NUMERIC 6,2 becomes NUMBER, DATE/TIME becomes DATETIME, and PHOTO becomes TEXT(99).
        Assert.Equal({"FOID TEXT(32)", "the_geom LINESTRING", "PipeRef TEXT(20)", "Diameter NUMBER", "Laid On DATETIME", "Photo TEXT(99)"}, Columns("Pipes", "Pipes"))
        Dim geometry As DataRow = DS.SimpleQueryWithResults("Pipes", "SELECT f_table_name, f_geometry_column, geometry_type, srid FROM geometry_columns").Rows.Cast(Of DataRow).Single
        ' The values are compared as strings, so the stored table name must be the lower-case
        ' "pipes".
        Assert.Equal({"pipes", "the_geom", "2", "27700"}, geometry.ItemArray.Select(Function(v) v.ToString))
        ' The query entry's lines are joined by Environment.NewLine, and the query selects FOID
        ' and AsText(the_geom) before *.
        Assert.Contains("NAME:""All Pipes""," & Environment.NewLine & "DATASOURCE:""Pipes""," & Environment.NewLine & "QUERY:""SELECT FOID,AsText(the_geom),* FROM Pipes"",", IO.File.ReadAllText(DesktopData & "/K-Queries.txt"))
        Assert.Equal(0, DS.PerformConnectionTest("Pipes", ""))
    End Sub

    <Fact>
    Public Sub AnAccessTableGetsXAndYColumns()
        Dim frm = NewSourceFromForm("Trees", "FeatureType:""Point""," & vbLf & "FieldName:""Species"",FieldType:""LIST"",FieldLength:""0"",FieldDecimals:""0""," & vbLf, 0)
        CallPrivate(frm, "CopyBlankDB", "Trees", ".accdb")
        Assert.Equal(DesktopData & "\DBs\Trees.accdb", frm.txtMDB.Text)
        CallPrivate(frm, "SaveConnection", "Trees")
        CallPrivate(frm, "CreateTable", "Trees")
        Assert.Contains("SOURCEFILE:""<DESKTOPDATA>\DBs\Trees.accdb"",", IO.File.ReadAllText(DesktopData & "/K-Sources.txt"))
        ' A Point feature gets X and Y number columns in place of a geometry column, and LIST
        ' becomes TEXT(99).
        Assert.Equal({"FOID TEXT(32)", "X NUMBER", "Y NUMBER", "Species TEXT(99)"}, Columns("Trees", "Trees"))
        Assert.Equal(0, DS.PerformConnectionTest("Trees", ""))
    End Sub

    <Fact>
    Public Sub AnExistingDatabaseIsKeptWhenReplaceIsDeclined()
        Dim frm = NewSourceFromForm("Trees", "FeatureType:""Point""," & vbLf, 5)
        CallPrivate(frm, "CopyBlankDB", "Trees", ".sqlite")
        ' The file is overwritten with "kept", so any fresh copy from the second call would show.
        IO.File.WriteAllText(DesktopData & "/DBs/Trees.sqlite", "kept")
        ' Closing the prompt without answering counts as declining; the box's title is returned
        ' and checked.
        Assert.Equal("External DB", AnswerNextBox(Sub() CallPrivate(frm, "CopyBlankDB", "Trees", ".sqlite")))
        Assert.Equal("kept", IO.File.ReadAllText(DesktopData & "/DBs/Trees.sqlite"))
    End Sub

End Class
