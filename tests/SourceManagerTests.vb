''' <summary>
''' Exercises the source manager form. A first start writes the sample ConnectionTest source and its
''' connection file, then shows them. Choosing "&lt;New Source&gt;" lists the form definitions, and
''' picking one fills in the name, table, FOID and X,Y fields. Saving inserts the new source before
''' "&lt;New Source&gt;", while a blank name only raises a box and leaves K-Sources.txt unchanged. A
''' saved source reloads with its &lt;DESKTOPDATA&gt; path and is replaced in place when saved
''' again. Further tests cover the group and fields each type index shows, Cancel, the inspection
''' toggle, and the browse buttons, which are answered through the file dialog's boxes.
''' </summary>
Public Class SourceManagerTests
    Inherits Sandbox

    <Fact>
    Public Sub FirstStartWritesTheSampleSourceAndShowsIt()
        Dim frm = Shown(Of frmSourceManager)()
        Assert.Equal({"ConnectionTest", "<New Source>"}, frm.cboDataSources.Items.Cast(Of String))
        Assert.Equal("ConnectionTest", frm.cboDataSources.Text)
        Assert.Equal("Microsoft SQL", frm.cboSourceType.Text)
        Assert.True(frm.groupSQLconnection.Visible)
        Assert.Equal(DesktopData & "\ExampleConnection.sqlconnection", frm.txtSQLconnection.Text)
        Assert.Equal("localhost\DALDARIX;K-Assets;sa;<password>", IO.File.ReadAllText(DesktopData & "/ExampleConnection.sqlconnection"))
        Assert.Equal({"Ktree", "uKey", "East,North"}, {frm.txtTable.Text, frm.txtFOIDfield.Text, frm.txtGEOMfields.Text})
    End Sub

    <Fact>
    Public Sub ANewSourceIsDefinedFromAFormDefinition()
        IO.Directory.CreateDirectory(Root & "/Forms")
        IO.File.WriteAllText(Root & "/Forms/Trees.JSN", "FeatureType:""Point""," & Environment.NewLine)
        Dim frm = Shown(Of frmSourceManager)()
        frm.cboDataSources.SelectedItem = "<New Source>"
        Assert.True(frm.txtNewSource.Visible)
        Assert.Equal({"Trees"}, frm.lstExistingFeatures.Items.Cast(Of String))
        frm.lstExistingFeatures.SelectedIndex = 0
        Assert.Equal({"Trees", "Trees", "FOID", "X,Y"}, {frm.txtNewSource.Text, frm.txtTable.Text, frm.txtFOIDfield.Text, frm.txtGEOMfields.Text})
        frm.btnSave.PerformClick()
        Assert.Equal({"ConnectionTest", "Trees", "<New Source>"}, frm.cboDataSources.Items.Cast(Of String))
        Assert.False(frm.txtNewSource.Visible)
    End Sub

    <Fact>
    Public Sub ANewSourceWithNoNameIsNotSaved()
        Dim frm = Shown(Of frmSourceManager)()
        frm.cboDataSources.SelectedItem = "<New Source>"
        Dim sBefore As String = IO.File.ReadAllText(DesktopData & "/K-Sources.txt")
        Assert.NotNull(AnswerNextBox(Sub() frm.btnSave.PerformClick()))
        Assert.Equal(sBefore, IO.File.ReadAllText(DesktopData & "/K-Sources.txt"))
        Assert.True(frm.txtNewSource.Visible)
    End Sub

    <Fact>
    Public Sub ASavedSourceIsShownAgainAndReplacedInPlace()
        Dim frm = Shown(Of frmSourceManager)()
        frm.cboDataSources.SelectedItem = "<New Source>"
        frm.txtNewSource.Text = "Gullies"
        frm.cboSourceType.SelectedIndex = 5
        Assert.Equal("AsText(the_geom)", frm.txtGEOMfields.Text)
        frm.txtSQLite.Text = DesktopData & "\DBs\Gullies.sqlite"
        frm.txtTable.Text = "gully"
        frm.txtFOIDfield.Text = "GID"
        frm.txtHistoryFields.Text = "InspID,DateInspected"
        frm.txtInspectionDetails.Text = "tblAsset,GullyID,LatestInspection"
        frm.btnSave.PerformClick()
        Assert.Contains("SOURCEFILE:""<DESKTOPDATA>\DBs\Gullies.sqlite"",", IO.File.ReadAllText(DesktopData & "/K-Sources.txt"))

        frm.cboDataSources.SelectedItem = "Gullies"
        Assert.Equal("SQLite", frm.cboSourceType.Text)
        Assert.True(frm.groupSQLite.Visible)
        Assert.Equal({"<DESKTOPDATA>\DBs\Gullies.sqlite", "gully", "GID", "AsText(the_geom)", "InspID,DateInspected", "tblAsset,GullyID,LatestInspection"},
                     {frm.txtSQLite.Text, frm.txtTable.Text, frm.txtFOIDfield.Text, frm.txtGEOMfields.Text, frm.txtHistoryFields.Text, frm.txtInspectionDetails.Text})

        frm.txtTable.Text = "gullies"
        frm.btnSave.PerformClick()
        Dim sSources As String = IO.File.ReadAllText(DesktopData & "/K-Sources.txt")
        Assert.Single(Text.RegularExpressions.Regex.Matches(sSources, "CLASS:""Gullies"""))
        Assert.Contains("SOURCETABLE:""gullies"",", sSources)
        Assert.StartsWith("{" & Environment.NewLine & "CLASS:""ConnectionTest"",", sSources)

        ' The sample has no history details, so the boxes keep what was shown.
        frm.cboDataSources.SelectedItem = "ConnectionTest"
        Assert.Equal("Ktree", frm.txtTable.Text)
        Assert.Equal("InspID,DateInspected", frm.txtHistoryFields.Text)
    End Sub

    <Fact>
    Public Sub TheSourceTypeChoosesTheConnectionGroupAndFields()
        Dim frm = Shown(Of frmSourceManager)()
        frm.cboSourceType.SelectedIndex = 2
        Assert.True(frm.groupESRI.Visible)
        Assert.False(frm.groupSQLconnection.Visible)
        Assert.False(frm.lnkTest.Enabled)
        Assert.False(frm.txtFOIDfield.Enabled)
        Assert.Equal("FOID", frm.txtFOIDfield.Text)
        frm.cboSourceType.SelectedIndex = 3
        Assert.True(frm.groupPostGIS.Visible)
        Assert.True(frm.lnkTest.Enabled)
        Assert.Equal("(eg mySchema.tree)", frm.lblTableExample.Text)
        ' An existing source keeps its geometry field when it becomes SQLite.
        frm.cboSourceType.SelectedIndex = 5
        Assert.True(frm.groupSQLite.Visible)
        Assert.True(frm.txtFOIDfield.Enabled)
        Assert.Equal("East,North", frm.txtGEOMfields.Text)
        Assert.Equal("(eg Trees)", frm.lblTableExample.Text)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheNewSource()
        Dim frm = Shown(Of frmSourceManager)()
        frm.cboDataSources.SelectedItem = "<New Source>"
        frm.txtNewSource.Text = "Unsaved"
        frm.btnCancel.PerformClick()
        Assert.False(frm.txtNewSource.Visible)
        Assert.True(frm.cboDataSources.Visible)
        Assert.Equal("ConnectionTest", frm.cboDataSources.Text)
        Assert.Equal(2, frm.cboDataSources.Items.Count)
    End Sub

    <Fact>
    Public Sub TheInspectionRelationsShowAndHide()
        Dim frm = Shown(Of frmSourceManager)()
        Dim bBefore As Boolean = frm.grpInspectionFields.Visible
        CallPrivate(frm, "lnkInspectionFields_LinkClicked", frm.lnkInspectionFields, Nothing)
        Assert.NotEqual(bBefore, frm.grpInspectionFields.Visible)
        CallPrivate(frm, "lnkInspectionFields_LinkClicked", frm.lnkInspectionFields, Nothing)
        Assert.Equal(bBefore, frm.grpInspectionFields.Visible)
    End Sub

    <Fact>
    Public Sub BrowsePutsTheChosenFileInTheConnectionBox()
        Dim frm = Shown(Of frmSourceManager)()
        Dim btnBrowse As Button() = {frm.btnSelect, frm.btnSelectSQL, frm.btnMXDsearch, frm.btnPostGISBrowse, frm.btnOracleSelect, frm.btnSQLiteSelect}
        Dim txtFile As TextBox() = {frm.txtMDB, frm.txtSQLconnection, frm.txtMXD, frm.txtPostGISconnection, frm.txtOracleConnection, frm.txtSQLite}
        Dim sExtensions As String() = {".csv", ".sqlconnection", ".mxd", ".postgisconnection", ".oracleconnection", ".db"}
        For iType As Integer = 0 To 5
            Dim i As Integer = iType
            Dim sChosen As String = IO.Path.Combine(Root, "chosen" & sExtensions(i))
            IO.File.WriteAllText(sChosen, "")
            frm.cboSourceType.SelectedIndex = i
            txtFile(i).Text = IO.Path.Combine(Root, "current" & sExtensions(i))
            ' As a user does: the file's name typed into the dialog, then Open.
            AnswerNextBox(Sub() btnBrowse(i).PerformClick(),
                          Sub(dialog)
                              Dim controls = dialog.Controls.Cast(Of Control)
                              controls.OfType(Of ComboBox).Single(Function(c) c.Text = IO.Path.GetFileName(txtFile(i).Text)).Text = sChosen
                              controls.OfType(Of Button).Single(Function(b) b.Text = "Open").PerformClick()
                          End Sub)
            Assert.Equal(sChosen, txtFile(i).Text)
        Next
    End Sub

End Class
