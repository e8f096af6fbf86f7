''' <summary>
''' Lets the user pick, create, edit, test and save named external data source definitions. Each
''' definition pairs a source type (Access, SQL, ESRI, PostGIS, Oracle or SQLite) with a file or
''' connection-file path, a table, a feature-ID field, geometry fields and optional history and
''' inspection definitions. On load the form seeds a sample sources file if none exists, then fills
''' the source list from the external-data library. Selecting a source copies its stored definition
''' into the controls, while the trailing "&lt;New Source&gt;" entry switches to a new-source mode
''' with a free-text name box. The source-type combo index is mapped to and from type strings in
''' three places, so cboSourceType_SelectedIndexChanged, LoadSourceDefinition and SaveConnection
''' must keep the same order. Saving, testing and table creation all write the on-screen values
''' through SaveConnection first.
''' </summary>
Public Class frmSourceManager


    ''' <summary>
    ''' Stacks every connection group at the Access group's position, hides them all, and disables
    ''' the test link and both field boxes. It then re-enables only what the chosen type uses, so
    ''' nothing from the previous type survives a change.
    ''' </summary>
    Private Sub cboSourceType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboSourceType.SelectedIndexChanged
        groupSQLconnection.Top = groupAccess.Top
        groupSQLconnection.Left = groupAccess.Left
        groupESRI.Top = groupAccess.Top
        groupESRI.Left = groupAccess.Left
        groupPostGIS.Top = groupAccess.Top
        groupPostGIS.Left = groupAccess.Left
        groupOracleConnection.Top = groupAccess.Top
        groupOracleConnection.Left = groupAccess.Left
        groupSQLite.Top = groupAccess.Top
        groupSQLite.Left = groupAccess.Left

        groupSQLconnection.Visible = False
        groupESRI.Visible = False
        groupAccess.Visible = False
        groupPostGIS.Visible = False
        groupOracleConnection.Visible = False
        groupSQLite.Visible = False

        lnkTest.Enabled = False
        txtGEOMfields.Enabled = False
        txtFOIDfield.Enabled = False

        lblTableExample.Text = "(eg Trees)"


        ' Indices 0 to 5 mean ACCESS, SQL, ESRI, POSTGIS, ORACLE and SQLITE, in the same order
        ' used when loading and saving. ESRI (2) leaves the test link and both field boxes
        ' disabled and forces the feature-ID to FOID. PostGIS (3) also forces FOID and keeps its
        ' box disabled, but allows geometry edits.
        Select Case cboSourceType.SelectedIndex
            Case 0
                groupAccess.Visible = True
                lnkTest.Enabled = True
                txtGEOMfields.Enabled = True
                txtFOIDfield.Enabled = True
            Case 1
                groupSQLconnection.Visible = True
                lnkTest.Enabled = True
                txtGEOMfields.Enabled = True
                txtFOIDfield.Enabled = True
            Case 2
                groupESRI.Visible = True
                txtFOIDfield.Text = "FOID"
            Case 3
                groupPostGIS.Visible = True
                lnkTest.Enabled = True
                txtFOIDfield.Text = "FOID"
                txtGEOMfields.Enabled = True
                lblTableExample.Text = "(eg mySchema.tree)"
            Case 4
                groupOracleConnection.Visible = True
                lnkTest.Enabled = True
                txtGEOMfields.Enabled = True
                txtFOIDfield.Enabled = True
            Case 5
                groupSQLite.Visible = True
                lnkTest.Enabled = True
                txtGEOMfields.Enabled = True
                txtFOIDfield.Enabled = True

                ' Only a new source gets this default geometry expression; an existing SQLite
                ' source keeps the text loaded from its definition. CreateTable treats any
                ' geometry text beginning with AsText as a spatial column named the_geom.
                If txtNewSource.Visible Then
                    txtGEOMfields.Text = "AsText(the_geom)"
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Ensures the desktop data folder exists. Only when K-Sources.txt is absent does it write one
    ''' sample SQL source plus the connection file that the sample points at. An existing sources
    ''' file is never rewritten, so user edits survive every start.
    ''' </summary>
    Private Sub CreateStartupSources()
        IO.Directory.CreateDirectory(GetMyDaldarixDesktopDataFolder())
        Dim JSONfile = GetMyDaldarixDesktopDataFolder() + "\K-Sources.txt"
        If System.IO.File.Exists(JSONfile) = True Then
        Else
            Dim sDefaultConnectionFile = GetMyDaldarixDesktopDataFolder() + "\ExampleConnection.sqlconnection"
            ' The entry uses the library's key:value block layout, with unquoted keys and a
            ' trailing comma after each value and after the closing brace. SOURCEGEOMETRY holds
            ' two comma-separated coordinate column names.
            Dim sDefaultSource As String = "{" + Environment.NewLine + _
                         "CLASS:""ConnectionTest""," & Environment.NewLine & _
                         "SOURCETYPE:""SQL""," & Environment.NewLine & _
                         "SOURCEFILE:""" & sDefaultConnectionFile & """," & Environment.NewLine & _
                         "SOURCETABLE:""Ktree""," & Environment.NewLine & _
                         "SOURCEFOID:""uKey""," & Environment.NewLine & _
                         "SOURCEGEOMETRY:""East,North""," & Environment.NewLine & _
                         "}," & Environment.NewLine
            Call WriteCompleteFile(JSONfile, sDefaultSource)
            ' The connection file is written next to the sources file so the sample entry's
            ' SOURCEFILE path exists.
            Call WriteCompleteFile(sDefaultConnectionFile, "localhost\DALDARIX;K-Assets;sa;<password>")
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the source list and appends the "&lt;New Source&gt;" entry last. Setting index 0
    ''' fires cboDataSources_SelectedIndexChanged, so the first stored source loads at once; with no
    ''' stored sources the new entry is selected and the form enters new-source mode.
    ''' </summary>
    Private Sub LoadDataSources()
        Dim DS As New pelritoExternalData.DesktopExternalDataSource
        Dim sListOfSources As List(Of String) = DS.GetListOfExternalSources
        cboDataSources.Items.Clear()
        cboDataSources.Items.AddRange(sListOfSources.ToArray)
        cboDataSources.Items.Add("<New Source>")
        If cboDataSources.Items.Count > 0 Then
            cboDataSources.SelectedIndex = 0
        End If
    End Sub

    Private Sub frmSourceManager_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sizes the form to end 24 pixels past the Save button's right edge.
        Me.Width = btnSave.Left + btnSave.Width + 24

        ' Startup sources are created before the list loads so a first run already shows the
        ' sample entry.
        Call CreateStartupSources()
        Call LoadDataSources()
    End Sub

    ''' <summary>
    ''' Reads the stored definition through ByRef arguments. If the lookup returns False the method
    ''' exits early and every control keeps its current text.
    ''' </summary>
    Private Sub LoadSourceDefinition(ByVal sSourceName As String)
        Dim sType As String = ""
        Dim sExternalTable As String = ""
        Dim sFOIDfield As String = ""
        Dim sGeometries As String = ""
        Dim sSource As String = ""
        Dim DS As New pelritoExternalData.DesktopExternalDataSource
        If DS.GetIndividualSourceDetails(sSourceName, sType, sSource, sExternalTable, sFOIDfield, sGeometries) = False Then
            Exit Sub
        End If
        ' Setting the type index first fires the type handler, which can reset the feature-ID and
        ' geometry text. The table, feature-ID and geometry values are assigned afterwards, so the
        ' stored values win. An unrecognised type string leaves the previous type selected.
        If sType = "ACCESS" Then
            cboSourceType.SelectedIndex = 0
            txtMDB.Text = sSource
        ElseIf sType = "SQL" Then
            cboSourceType.SelectedIndex = 1
            txtSQLconnection.Text = sSource
        ElseIf sType = "ESRI" Then
            cboSourceType.SelectedIndex = 2
            txtMXD.Text = sSource
        ElseIf sType = "POSTGIS" Then
            cboSourceType.SelectedIndex = 3
            txtPostGISconnection.Text = sSource
        ElseIf sType = "ORACLE" Then
            cboSourceType.SelectedIndex = 4
            txtOracleConnection.Text = sSource
        ElseIf sType = "SQLITE" Then
            cboSourceType.SelectedIndex = 5
            txtSQLite.Text = sSource

        End If
        txtTable.Text = sExternalTable
        txtFOIDfield.Text = sFOIDfield
        txtGEOMfields.Text = sGeometries
        'Add history fields
        Dim sHistoryDefinition As String = ""
        Dim sInspectionDefinition As String = ""
        ' History and inspection boxes change only when the library finds that section; otherwise
        ' they keep their current text.
        If DS.GetIndividualSourceHistoryDetails(sSourceName, sHistoryDefinition, sInspectionDefinition) Then
            txtHistoryFields.Text = sHistoryDefinition
            txtInspectionDetails.Text = sInspectionDefinition
        End If


    End Sub

    ''' <summary>
    ''' Tests the source named in the list, not a new-source name. A result of zero or more is a
    ''' record count, so an empty table reports 0 records and still counts as success; a negative
    ''' result means failure, with the reason in sMessage.
    ''' </summary>
    Private Sub TestConnection()
        Dim sMessage As String = ""
        Dim DS As New pelritoExternalData.DesktopExternalDataSource
        Dim iResult As Integer = DS.PerformConnectionTest(cboDataSources.Text, sMessage)
        If iResult >= 0 Then
            MessageBox.Show("Query Successful: " & iResult & " records in table")
        Else
            MessageBox.Show("Query Failed: " & sMessage)
        End If
    End Sub


    Private Sub lnkTest_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkTest.LinkClicked
        ' The controls are saved first so the test runs against what is on screen rather than the
        ' previously stored definition.
        Call SaveConnection(cboDataSources.Text)
        Call TestConnection()
    End Sub


    ''' <summary>
    ''' Replaces a leading desktop data folder prefix, matched case-insensitively, with the
    ''' &lt;DESKTOPDATA&gt; token. With folder C:\Data, the path C:\data\DBs\a.accdb becomes
    ''' &lt;DESKTOPDATA&gt;\DBs\a.accdb. Paths outside the folder are returned unchanged.
    ''' </summary>
    Private Function LocaliseDataSource(ByVal sFile As String) As String
        Dim sDesktopDataFolder As String = pelritoUtils.GetMyDaldarixDesktopDataFolder
        If sFile.ToLower.StartsWith(sDesktopDataFolder.ToLower) Then
            sFile = "<DESKTOPDATA>" & sFile.Substring(sDesktopDataFolder.Length)
        End If
        Return sFile
    End Function

    Private Sub SaveConnection(ByVal sSourceName As String)
        Dim sDBtype As String = ""
        Dim sSourceFile As String = ""
        ' Blank names and anything starting with < are ignored, so callers can pass the list text
        ' without checking for the new-source entry.
        If sSourceName = "" Or sSourceName.StartsWith("<") Then
            Exit Sub
        End If
        Dim DS As New pelritoExternalData.DesktopExternalDataSource
        ' Only Access and SQLite paths are localised; connection-file paths for the other types
        ' are stored exactly as typed.
        If cboSourceType.SelectedIndex = 0 Then
            sDBtype = "ACCESS"
            sSourceFile = txtMDB.Text
            sSourceFile = LocaliseDataSource(sSourceFile)
        ElseIf cboSourceType.SelectedIndex = 1 Then
            sDBtype = "SQL"
            sSourceFile = txtSQLconnection.Text

        ElseIf cboSourceType.SelectedIndex = 2 Then
            sDBtype = "ESRI"
            sSourceFile = txtMXD.Text
        ElseIf cboSourceType.SelectedIndex = 3 Then
            sDBtype = "POSTGIS"
            sSourceFile = txtPostGISconnection.Text
        ElseIf cboSourceType.SelectedIndex = 4 Then
            sDBtype = "ORACLE"
            sSourceFile = txtOracleConnection.Text
        ElseIf cboSourceType.SelectedIndex = 5 Then
            sDBtype = "SQLITE"
            sSourceFile = txtSQLite.Text
            sSourceFile = LocaliseDataSource(sSourceFile)

        End If
        Dim sHistoryDefinition As String = txtHistoryFields.Text
        Dim sInspectionDefinition As String = txtInspectionDetails.Text
        ' The table, feature-ID and geometry values come straight from their boxes whatever the
        ' type, together with both definition texts.
        Call DS.SaveConnectionDetails(sSourceName, sDBtype, sSourceFile, txtTable.Text, txtFOIDfield.Text, txtGEOMfields.Text, sHistoryDefinition, sInspectionDefinition)
    End Sub

    ''' <summary>
    ''' Prefills and shows the given dialog modally, then returns its FileName, which starts as the
    ''' prefilled default. Callers skip the update when the result is empty.
    ''' </summary>
    Private Function SelectFile(ByVal d As FileDialog, ByVal sTitle As String, ByVal sInitFolder As String, ByVal sDefault As String, ByVal sFilter As String, ByVal bAsSave As Boolean) As String
        d.FileName = sDefault
        d.Filter = sFilter
        d.InitialDirectory = sInitFolder
        d.Title = sTitle
        d.ShowDialog()
        SelectFile = d.FileName
    End Function

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' The filter offers Access databases and CSV files; either choice is saved as an ACCESS
        ' source path.
        Dim sFile As String = SelectFile(OpenFileDialog, "Select Microsoft Access / CSV File", "", txtMDB.Text, "All Access Files|*.mdb;*.accdb|ASCII CSV Files|*.csv;", False)
        If sFile = "" Then Exit Sub
        txtMDB.Text = sFile
    End Sub

    Private Sub btnSelectSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectSQL.Click
        Dim sFile As String = SelectFile(OpenFileDialog, "Select Microsoft SQL Connection File", "", txtSQLconnection.Text, "SQL connection details files|*.sqlconnection", False)
        If sFile = "" Then Exit Sub
        txtSQLconnection.Text = sFile
    End Sub

    Private Sub btnSQLedit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLedit.Click
        ' The editor is given the path in the box; this form reads nothing back from it after it
        ' closes.
        Dim frm As New frmSQLconnectionDetails
        frm.LoadConfig(txtSQLconnection.Text)
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Leaves new-source mode by reselecting the first list entry, which reloads that source, then
    ''' swaps the name box back for the list.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        cboDataSources.SelectedIndex = 0
        txtNewSource.Visible = False
        cboDataSources.Visible = True
        btnCancel.Visible = False
        lnkTest.Enabled = True
    End Sub

    ''' <summary>
    ''' Lists the base names of the *.JSN form definition files in the forms folder. The list is
    ''' placed 6 pixels to the right of the new-source name box, where picking an entry pre-fills
    ''' the new source.
    ''' </summary>
    Private Sub LoadExistingFeatures()
        IO.Directory.CreateDirectory(GetMyDaldarixFormsFolder())
        Dim sJSONfiles As String() = System.IO.Directory.GetFiles(GetMyDaldarixFormsFolder(), "*.JSN")
        lstExistingFeatures.Items.Clear()
        For Each sFile As String In sJSONfiles
            lstExistingFeatures.Items.Add(System.IO.Path.GetFileNameWithoutExtension(sFile))
        Next
        lstExistingFeatures.Top = txtNewSource.Top
        lstExistingFeatures.Left = txtNewSource.Left + txtNewSource.Width + 6
        lstExistingFeatures.Visible = True
    End Sub

    Private Sub cboDataSources_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboDataSources.SelectedIndexChanged
        ' Any entry starting with < is treated as the new-source entry. SaveConnection refuses
        ' such names, so no stored source can collide with it.
        If cboDataSources.Text.StartsWith("<") = False Then
            Call LoadSourceDefinition(cboDataSources.Text)
        Else
            ' New-source mode: the free-text box takes the list's place, and the type resets to
            ' Access, which fires the type handler. The create links and the list of existing form
            ' definitions then appear as starting points.
            txtNewSource.Visible = True
            txtNewSource.Left = cboDataSources.Left
            cboDataSources.Visible = False
            cboSourceType.SelectedIndex = 0
            txtTable.Text = ""
            btnCancel.Visible = True
            lnkTest.Enabled = False
            lnkCreate.Visible = True
            lnkCreateSQLite.Visible = True
            lnkCreateTable.Visible = True
            Call LoadExistingFeatures()
            txtMDB.Text = ""
        End If
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim sSourceName As String = ""
        Dim bClearActions As Boolean = False
        ' The name comes from the free-text box in new-source mode, otherwise from the list.
        If txtNewSource.Visible Then
            sSourceName = txtNewSource.Text
            bClearActions = True
        Else
            sSourceName = cboDataSources.Text
        End If
        If sSourceName = "" Or sSourceName.StartsWith("<") Then
            MsgBox("Nothing to save")
            Exit Sub
        End If
        Call SaveConnection(sSourceName)

        ' After a new source is saved the form returns to list mode and reloads, which selects the
        ' first entry rather than the one just saved.
        If bClearActions Then
            btnCancel.Visible = False
            txtNewSource.Visible = False
            cboDataSources.Visible = True
            lnkTest.Enabled = True
            LoadDataSources()
        End If
    End Sub

    Private Sub btnMXDsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMXDsearch.Click
        ' ESRI sources store the chosen map document path.
        Dim sFile As String = SelectFile(OpenFileDialog, "Select Esri MXD", "", txtMXD.Text, "Esri Drawing Files|*.mxd", False)
        If sFile = "" Then Exit Sub
        txtMXD.Text = sFile
    End Sub

    Private Sub txtMXD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMXD.TextChanged

    End Sub

    Private Sub btnPostGISBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPostGISBrowse.Click
        ' PostGIS sources store the path of a .postgisconnection file; the Edit button opens that
        ' file in its own dialog.
        Dim sFile As String = SelectFile(OpenFileDialog, "Select PostGIS Connection File", "", txtPostGISconnection.Text, "PostGIS connection details files|*.postgisconnection", False)
        If sFile = "" Then Exit Sub
        txtPostGISconnection.Text = sFile
    End Sub

    Private Sub btnPostGISEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPostGISEdit.Click
        Dim frm As New frmPostGISconnectionDetails
        frm.LoadConfig(txtPostGISconnection.Text)
        frm.ShowDialog()
    End Sub

    Private Sub btnOracleSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOracleSelect.Click
        ' Oracle sources likewise store a connection-file path rather than connection details.
        Dim sFile As String = SelectFile(OpenFileDialog, "Select Oracle Connection File", "", txtOracleConnection.Text, "Oracle connection details files|*.oracleconnection", False)
        If sFile = "" Then Exit Sub
        txtOracleConnection.Text = sFile
    End Sub



    Private Sub btnOracleEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOracleEdit.Click
        Dim frm As New frmOracleConnectionDetails
        frm.LoadConfig(txtOracleConnection.Text)
        frm.ShowDialog()
    End Sub

    Private Sub lnkInspectionFields_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkInspectionFields.LinkClicked
        ' Only visibility changes; the inspection box is loaded and saved whether it is shown or
        ' not.
        grpInspectionFields.Visible = Not grpInspectionFields.Visible
    End Sub

    ''' <summary>
    ''' Copies the install template K-DB plus the extension into DBs under the desktop data folder,
    ''' named sDBname plus the extension; for example "Trees" with ".sqlite" gives DBs\Trees.sqlite.
    ''' If the template is missing it returns False before any path box changes.
    ''' </summary>
    Private Function CopyBlankDB(ByVal sDBname As String, ByVal sEXT As String) As Boolean
        Dim sDBfolder As String = GetMyDaldarixDesktopDataFolder() & "\DBs"
        IO.Directory.CreateDirectory(sDBfolder)
        sDBfolder = sDBfolder & "\" & sDBname & sEXT
        Dim sTemplateDB As String = getAppPath() + "\install\K-DB" + sEXT
        If IO.File.Exists(sTemplateDB) = False Then
            MessageBox.Show("Template accdb Now Found")
            Return False
        End If
        ' The path box is filled before the overwrite prompt, so answering No still points the
        ' source at the existing file.
        If sEXT = ".accdb" Then
            txtMDB.Text = sDBfolder
        End If
        If sEXT = ".sqlite" Then
            txtSQLite.Text = sDBfolder
        End If

        If IO.File.Exists(sDBfolder) Then
            If MessageBox.Show("WARNING! Database Exists, Replace?", "External DB", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then
                Return True
            End If
        End If
        pelritoUtils.CopyFile(sTemplateDB, sDBfolder)
    End Function

    Private Sub lnkCreate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCreate.LinkClicked
        ' The suggested name defaults to the new source's name. An empty reply, which includes
        ' Cancel, creates nothing.
        Dim sNewDB As String = InputBox("Create New Access Database", "External Data Source", txtNewSource.Text)
        If sNewDB = "" Then Exit Sub
        CopyBlankDB(sNewDB, ".accdb")
    End Sub

    Private Sub lstExistingFeatures_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExistingFeatures.DoubleClick
        ' Double-clicking closes the list once a definition has been picked.
        lstExistingFeatures.Visible = False
    End Sub

    Private Sub lstExistingFeatures_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstExistingFeatures.SelectedIndexChanged
        ' Names both the source and its table after the chosen form definition, and sets FOID plus
        ' X,Y. With those values CreateTable adds X and Y as two NUMBER columns.
        txtNewSource.Text = lstExistingFeatures.SelectedItem
        txtTable.Text = lstExistingFeatures.SelectedItem
        txtFOIDfield.Text = "FOID"
        txtGEOMfields.Text = "X,Y"
    End Sub

    ''' <summary>
    ''' Builds the external table from the form definition that shares the source's name. It adds
    ''' the feature-ID key first, then the geometry columns, then one column per field line, and
    ''' finally registers an "All" query. Each step is a separate statement, so a failure part-way
    ''' leaves earlier columns in place.
    ''' </summary>
    Private Sub CreateTable(ByVal sSourceName As String)
        Dim DS As New pelritoExternalData.DesktopExternalDataSource
        Dim sql As String = ""
        ' The feature-ID becomes a TEXT(32) primary key. If CREATE TABLE fails, the message is
        ' shown and the column additions still run.
        sql = "CREATE TABLE " & txtTable.Text & " (" & txtFOIDfield.Text & " TEXT(32) NOT NULL PRIMARY KEY)"
        Try
            DS.SimpleQueryWithResults(sSourceName, sql)
        Catch ex As Exception
            MessageBox.Show("Enable to Create Table:" & ex.Message)
        End Try


        ' The first line's FeatureType chooses the PostGIS geometry kind; every line that has a
        ' FieldName describes one column.
        Dim fields As List(Of String) = pelritoUtils.ReadAllLines(pelritoUtils.GetFormFilePath(sSourceName))
        Dim FeatureType As String = ""
        If fields.Count > 0 Then
            FeatureType = pelritoUtils.ExtractJSONfield("FeatureType", fields.First)
        End If
        ' An AsText expression adds a PostGIS the_geom column through AddGeometryColumn, typed
        ' POINT unless the feature type is Linear or Area. A single name with no comma becomes one
        ' MEMO column. Otherwise only the first two comma-separated names are added, each as a
        ' NUMBER column.
        If txtGEOMfields.Text.StartsWith("AsText") Then
            Dim EPSG As String = "27700"
            Dim sPostgisType As String = "POINT"
            If FeatureType = "Linear" Then sPostgisType = "LINESTRING"
            If FeatureType = "Area" Then sPostgisType = "POLYGON"
            sql = "SELECT AddGeometryColumn('" & txtTable.Text & "', 'the_geom'," & EPSG & ", '" & sPostgisType & "', 2)"
            DS.SimpleQueryWithResults(sSourceName, sql)
        Else
            If pelritoUtils.getCharCount(txtGEOMfields.Text, ",") = 0 Then
                sql = "ALTER TABLE " & txtTable.Text & " ADD COLUMN " & txtGEOMfields.Text & " MEMO"
                DS.SimpleQueryWithResults(sSourceName, sql)
            Else
                sql = "ALTER TABLE " & txtTable.Text & " ADD COLUMN " & pelritoUtils.getCSVField(0, txtGEOMfields.Text, ",") & " NUMBER"
                DS.SimpleQueryWithResults(sSourceName, sql)
                sql = "ALTER TABLE " & txtTable.Text & " ADD COLUMN " & pelritoUtils.getCSVField(1, txtGEOMfields.Text, ",") & " NUMBER"
                DS.SimpleQueryWithResults(sSourceName, sql)
            End If
        End If

        'Create Columns
        For Each line As String In fields
            Dim sDBtype As String = ""
            Dim sFieldName As String = pelritoUtils.ExtractJSONfield("FieldName", line)
            If sFieldName = "" Then Continue For
            Dim sFieldType As String = pelritoUtils.ExtractJSONfield("FieldType", line).ToUpper
            ' An error on one field is caught so the remaining fields are still attempted.
            Try
                ' PHOTO, SKETCH and LIST always get TEXT(99). TEXT uses its FieldLength, or 32
                ' when that is missing or zero, so FieldLength 50 gives TEXT(50).
                If sFieldType = "TEXT" Or sFieldType = "PHOTO" Or sFieldType = "SKETCH" Or sFieldType = "LIST" Then
                    Dim iFieldLength As Integer = pelritoUtils.ToInt(pelritoUtils.ExtractJSONfield("FieldLength", line))
                    If sFieldType = "PHOTO" Or sFieldType = "SKETCH" Or sFieldType = "LIST" Then iFieldLength = 99
                    If iFieldLength = 0 Then
                        iFieldLength = 32
                    End If
                    sDBtype = "TEXT(" & iFieldLength.ToString & ")"
                Else
                    ' NUMERIC becomes INTEGER when FieldDecimals is zero or absent and NUMBER
                    ' otherwise, so FieldDecimals 2 gives NUMBER.
                    If sFieldType = "NUMERIC" Then
                        Dim iFieldLength As Integer = pelritoUtils.ToInt(pelritoUtils.ExtractJSONfield("FieldLength", line))
                        If iFieldLength = 0 Then
                            iFieldLength = 10
                        End If
                        Dim iFieldDecimals As Integer = pelritoUtils.ToInt(pelritoUtils.ExtractJSONfield("FieldDecimals", line))
                        If iFieldDecimals = 0 Then
                            sDBtype = "INTEGER"
                        Else
                            sDBtype = "NUMBER"
                        End If

                    Else
                        ' Any other field type leaves sDBtype empty and gets no column.
                        If sFieldType = "DATE/TIME" Then
                            sDBtype = "DATETIME"
                        End If
                    End If
                End If
                If sDBtype <> "" Then
                    ' Names containing spaces are bracketed, so Tree Height becomes [Tree Height].
                    If sFieldName.Contains(" ") Then
                        sFieldName = "[" & sFieldName & "]"
                    End If
                    sql = "ALTER TABLE " & txtTable.Text & " ADD COLUMN " & sFieldName & " " & sDBtype
                    DS.SimpleQueryWithResults(sSourceName, sql)
                End If
            Catch ex As Exception

            End Try

        Next


        'Create a Query
        Dim sQuery As String = GenerateDefaultQuery(sSourceName, txtFOIDfield.Text, txtGEOMfields.Text, txtTable.Text)
        ' Saved under "All " plus the source name, matching the NAME written by
        ' GenerateDefaultQuery.
        DS.SaveUpdatedQuery("All " & sSourceName, sQuery)

    End Sub

    ''' <summary>
    ''' Builds a query block in the same key:value layout as the sources file, listing the
    ''' feature-ID and geometry before every column. For example, source Trees with FOID, X,Y and
    ''' table Trees yields SELECT FOID,X,Y,* FROM Trees.
    ''' </summary>
    Private Function GenerateDefaultQuery(ByVal sSourceName As String, ByVal sFOIDField As String, ByVal sGEOMField As String, ByVal sTable As String) As String
        Dim sDefinition As String = ""

        sDefinition = sDefinition + "{" & Environment.NewLine
        sDefinition = sDefinition + "NAME:""All " & sSourceName & """," + Environment.NewLine
        sDefinition = sDefinition + "DATASOURCE:""" & sSourceName & """," + Environment.NewLine
        sDefinition = sDefinition + "QUERY:""SELECT " & sFOIDField & "," & sGEOMField & ",* FROM " & sTable & """," & Environment.NewLine
        sDefinition = sDefinition + "}" + Environment.NewLine + Environment.NewLine

        Return sDefinition
    End Function

    Private Sub lnkCreateTable_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCreateTable.LinkClicked
        If MessageBox.Show("WARNING! Creating the database table from the form definition may destroy any existing data in the '" & txtTable.Text & "' database table." _
        & Environment.NewLine + Environment.NewLine + "Continue?", "External DB", MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Exit Sub
        ' The name comes from the free-text box in new-source mode, otherwise from the list.
        Dim sSourceName As String
        If txtNewSource.Visible Then
            sSourceName = txtNewSource.Text
        Else
            sSourceName = cboDataSources.Text
        End If
        ' CreateTable passes only the source name to the library, so the on-screen definition is
        ' saved first and its statements use that definition.
        Call SaveConnection(sSourceName)
        Call CreateTable(sSourceName)
        MessageBox.Show("Creation Complete")
    End Sub

    Private Sub lnkCreateSQLite_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkCreateSQLite.LinkClicked
        ' Creates a SQLite file the same way lnkCreate does for Access, defaulting the name to the
        ' new source's name.
        Dim sNewDB As String = InputBox("Create New SQLite Database", "External Data Source", txtNewSource.Text)
        If sNewDB = "" Then Exit Sub
        CopyBlankDB(sNewDB, ".sqlite")
    End Sub

    Private Sub btnSQLiteSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSQLiteSelect.Click
        ' Both .sqlite and .db files are accepted; the path is only localised when the source is
        ' saved.
        Dim sFile As String = SelectFile(OpenFileDialog, "Select SQLite/SpaciaLite File", "", txtSQLite.Text, "All SQLite Files|*.sqlite;*.db", False)
        If sFile = "" Then Exit Sub
        txtSQLite.Text = sFile
    End Sub


End Class
