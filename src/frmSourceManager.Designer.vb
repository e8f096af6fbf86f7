<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSourceManager
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtTable = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cboSourceType = New System.Windows.Forms.ComboBox()
        Me.cboDataSources = New System.Windows.Forms.ComboBox()
        Me.lnkTest = New System.Windows.Forms.LinkLabel()
        Me.groupAccess = New System.Windows.Forms.GroupBox()
        Me.lnkCreate = New System.Windows.Forms.LinkLabel()
        Me.btnSelect = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtMDB = New System.Windows.Forms.TextBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.lblTableExample = New System.Windows.Forms.Label()
        Me.groupSQLconnection = New System.Windows.Forms.GroupBox()
        Me.btnSQLedit = New System.Windows.Forms.Button()
        Me.btnSelectSQL = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSQLconnection = New System.Windows.Forms.TextBox()
        Me.txtNewSource = New System.Windows.Forms.TextBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtFOIDfield = New System.Windows.Forms.TextBox()
        Me.txtGEOMfields = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.groupESRI = New System.Windows.Forms.GroupBox()
        Me.btnMXDsearch = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtMXD = New System.Windows.Forms.TextBox()
        Me.groupPostGIS = New System.Windows.Forms.GroupBox()
        Me.btnPostGISEdit = New System.Windows.Forms.Button()
        Me.btnPostGISBrowse = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtPostGISconnection = New System.Windows.Forms.TextBox()
        Me.groupOracleConnection = New System.Windows.Forms.GroupBox()
        Me.btnOracleEdit = New System.Windows.Forms.Button()
        Me.btnOracleSelect = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtOracleConnection = New System.Windows.Forms.TextBox()
        Me.grpInspectionFields = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtInspectionDetails = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtHistoryFields = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.lnkInspectionFields = New System.Windows.Forms.LinkLabel()
        Me.lnkCreateTable = New System.Windows.Forms.LinkLabel()
        Me.lstExistingFeatures = New System.Windows.Forms.ListBox()
        Me.groupSQLite = New System.Windows.Forms.GroupBox()
        Me.lnkCreateSQLite = New System.Windows.Forms.LinkLabel()
        Me.btnSQLiteSelect = New System.Windows.Forms.Button()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtSQLite = New System.Windows.Forms.TextBox()
        Me.groupAccess.SuspendLayout()
        Me.groupSQLconnection.SuspendLayout()
        Me.groupESRI.SuspendLayout()
        Me.groupPostGIS.SuspendLayout()
        Me.groupOracleConnection.SuspendLayout()
        Me.grpInspectionFields.SuspendLayout()
        Me.groupSQLite.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtTable
        '
        Me.txtTable.Location = New System.Drawing.Point(127, 138)
        Me.txtTable.Name = "txtTable"
        Me.txtTable.Size = New System.Drawing.Size(138, 20)
        Me.txtTable.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 141)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Data Source Table"
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(402, 369)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(95, 28)
        Me.btnSave.TabIndex = 10
        Me.btnSave.Text = "Save"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 13)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Feature"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 37)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(94, 13)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Data Source Type"
        '
        'cboSourceType
        '
        Me.cboSourceType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSourceType.FormattingEnabled = True
        Me.cboSourceType.Items.AddRange(New Object() {"Microsoft Access", "Microsoft SQL", "Esri GeoDatabase", "Quantum / PostGIS", "Oracle DB", "SQLite"})
        Me.cboSourceType.Location = New System.Drawing.Point(127, 37)
        Me.cboSourceType.Name = "cboSourceType"
        Me.cboSourceType.Size = New System.Drawing.Size(138, 21)
        Me.cboSourceType.TabIndex = 16
        '
        'cboDataSources
        '
        Me.cboDataSources.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDataSources.FormattingEnabled = True
        Me.cboDataSources.Location = New System.Drawing.Point(127, 9)
        Me.cboDataSources.Name = "cboDataSources"
        Me.cboDataSources.Size = New System.Drawing.Size(138, 21)
        Me.cboDataSources.TabIndex = 17
        '
        'lnkTest
        '
        Me.lnkTest.AutoSize = True
        Me.lnkTest.Location = New System.Drawing.Point(404, 141)
        Me.lnkTest.Name = "lnkTest"
        Me.lnkTest.Size = New System.Drawing.Size(85, 13)
        Me.lnkTest.TabIndex = 11
        Me.lnkTest.TabStop = True
        Me.lnkTest.Text = "Test Connection"
        '
        'groupAccess
        '
        Me.groupAccess.Controls.Add(Me.lnkCreate)
        Me.groupAccess.Controls.Add(Me.btnSelect)
        Me.groupAccess.Controls.Add(Me.Label8)
        Me.groupAccess.Controls.Add(Me.txtMDB)
        Me.groupAccess.Location = New System.Drawing.Point(127, 64)
        Me.groupAccess.Name = "groupAccess"
        Me.groupAccess.Size = New System.Drawing.Size(367, 68)
        Me.groupAccess.TabIndex = 18
        Me.groupAccess.TabStop = False
        Me.groupAccess.Text = "Microsoft Access Connection Details"
        Me.groupAccess.Visible = False
        '
        'lnkCreate
        '
        Me.lnkCreate.AutoSize = True
        Me.lnkCreate.Location = New System.Drawing.Point(231, 19)
        Me.lnkCreate.Name = "lnkCreate"
        Me.lnkCreate.Size = New System.Drawing.Size(87, 13)
        Me.lnkCreate.TabIndex = 12
        Me.lnkCreate.TabStop = True
        Me.lnkCreate.Text = "Create Database"
        Me.lnkCreate.Visible = False
        '
        'btnSelect
        '
        Me.btnSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelect.Location = New System.Drawing.Point(324, 32)
        Me.btnSelect.Name = "btnSelect"
        Me.btnSelect.Size = New System.Drawing.Size(37, 25)
        Me.btnSelect.TabIndex = 11
        Me.btnSelect.Text = ".."
        Me.btnSelect.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(7, 19)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(61, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Access File"
        '
        'txtMDB
        '
        Me.txtMDB.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMDB.Location = New System.Drawing.Point(10, 35)
        Me.txtMDB.Name = "txtMDB"
        Me.txtMDB.Size = New System.Drawing.Size(308, 20)
        Me.txtMDB.TabIndex = 3
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'lblTableExample
        '
        Me.lblTableExample.AutoSize = True
        Me.lblTableExample.Enabled = False
        Me.lblTableExample.Location = New System.Drawing.Point(268, 141)
        Me.lblTableExample.Name = "lblTableExample"
        Me.lblTableExample.Size = New System.Drawing.Size(55, 13)
        Me.lblTableExample.TabIndex = 19
        Me.lblTableExample.Text = "(eg Trees)"
        '
        'groupSQLconnection
        '
        Me.groupSQLconnection.Controls.Add(Me.btnSQLedit)
        Me.groupSQLconnection.Controls.Add(Me.btnSelectSQL)
        Me.groupSQLconnection.Controls.Add(Me.Label10)
        Me.groupSQLconnection.Controls.Add(Me.txtSQLconnection)
        Me.groupSQLconnection.Location = New System.Drawing.Point(594, 177)
        Me.groupSQLconnection.Name = "groupSQLconnection"
        Me.groupSQLconnection.Size = New System.Drawing.Size(362, 68)
        Me.groupSQLconnection.TabIndex = 20
        Me.groupSQLconnection.TabStop = False
        Me.groupSQLconnection.Text = "Microsoft SQL Connection Details"
        Me.groupSQLconnection.Visible = False
        '
        'btnSQLedit
        '
        Me.btnSQLedit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSQLedit.Location = New System.Drawing.Point(319, 29)
        Me.btnSQLedit.Name = "btnSQLedit"
        Me.btnSQLedit.Size = New System.Drawing.Size(37, 25)
        Me.btnSQLedit.TabIndex = 12
        Me.btnSQLedit.Text = "Edit"
        Me.btnSQLedit.UseVisualStyleBackColor = True
        '
        'btnSelectSQL
        '
        Me.btnSelectSQL.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSelectSQL.Location = New System.Drawing.Point(277, 29)
        Me.btnSelectSQL.Name = "btnSelectSQL"
        Me.btnSelectSQL.Size = New System.Drawing.Size(37, 25)
        Me.btnSelectSQL.TabIndex = 11
        Me.btnSelectSQL.Text = ".."
        Me.btnSelectSQL.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 19)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Connection File"
        '
        'txtSQLconnection
        '
        Me.txtSQLconnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLconnection.Location = New System.Drawing.Point(10, 32)
        Me.txtSQLconnection.Name = "txtSQLconnection"
        Me.txtSQLconnection.Size = New System.Drawing.Size(264, 20)
        Me.txtSQLconnection.TabIndex = 3
        '
        'txtNewSource
        '
        Me.txtNewSource.Location = New System.Drawing.Point(271, 12)
        Me.txtNewSource.Name = "txtNewSource"
        Me.txtNewSource.Size = New System.Drawing.Size(138, 20)
        Me.txtNewSource.TabIndex = 21
        Me.txtNewSource.Visible = False
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(301, 369)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 28)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        Me.btnCancel.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 167)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 13)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "UniqueID Field"
        '
        'txtFOIDfield
        '
        Me.txtFOIDfield.Location = New System.Drawing.Point(127, 164)
        Me.txtFOIDfield.Name = "txtFOIDfield"
        Me.txtFOIDfield.Size = New System.Drawing.Size(138, 20)
        Me.txtFOIDfield.TabIndex = 24
        '
        'txtGEOMfields
        '
        Me.txtGEOMfields.Location = New System.Drawing.Point(127, 190)
        Me.txtGEOMfields.Name = "txtGEOMfields"
        Me.txtGEOMfields.Size = New System.Drawing.Size(138, 20)
        Me.txtGEOMfields.TabIndex = 26
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 193)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Geometry Field(s)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(268, 193)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 13)
        Me.Label3.TabIndex = 27
        Me.Label3.Text = "(eg Easting,Northing)"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Enabled = False
        Me.Label4.Location = New System.Drawing.Point(268, 167)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(45, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "(eg uID)"
        '
        'groupESRI
        '
        Me.groupESRI.Controls.Add(Me.btnMXDsearch)
        Me.groupESRI.Controls.Add(Me.Label11)
        Me.groupESRI.Controls.Add(Me.txtMXD)
        Me.groupESRI.Location = New System.Drawing.Point(594, 90)
        Me.groupESRI.Name = "groupESRI"
        Me.groupESRI.Size = New System.Drawing.Size(362, 68)
        Me.groupESRI.TabIndex = 29
        Me.groupESRI.TabStop = False
        Me.groupESRI.Text = "ESRI ArcGIS Connection Details"
        Me.groupESRI.Visible = False
        '
        'btnMXDsearch
        '
        Me.btnMXDsearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMXDsearch.Location = New System.Drawing.Point(319, 29)
        Me.btnMXDsearch.Name = "btnMXDsearch"
        Me.btnMXDsearch.Size = New System.Drawing.Size(37, 25)
        Me.btnMXDsearch.TabIndex = 11
        Me.btnMXDsearch.Text = ".."
        Me.btnMXDsearch.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 19)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(121, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "ESRI drawing file (MXD)"
        '
        'txtMXD
        '
        Me.txtMXD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMXD.Location = New System.Drawing.Point(10, 32)
        Me.txtMXD.Name = "txtMXD"
        Me.txtMXD.Size = New System.Drawing.Size(302, 20)
        Me.txtMXD.TabIndex = 3
        '
        'groupPostGIS
        '
        Me.groupPostGIS.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.groupPostGIS.Controls.Add(Me.btnPostGISEdit)
        Me.groupPostGIS.Controls.Add(Me.btnPostGISBrowse)
        Me.groupPostGIS.Controls.Add(Me.Label12)
        Me.groupPostGIS.Controls.Add(Me.txtPostGISconnection)
        Me.groupPostGIS.Location = New System.Drawing.Point(594, 12)
        Me.groupPostGIS.Name = "groupPostGIS"
        Me.groupPostGIS.Size = New System.Drawing.Size(928, 68)
        Me.groupPostGIS.TabIndex = 30
        Me.groupPostGIS.TabStop = False
        Me.groupPostGIS.Text = "Quantum / PostGIS Connection Details"
        Me.groupPostGIS.Visible = False
        '
        'btnPostGISEdit
        '
        Me.btnPostGISEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPostGISEdit.Location = New System.Drawing.Point(885, 29)
        Me.btnPostGISEdit.Name = "btnPostGISEdit"
        Me.btnPostGISEdit.Size = New System.Drawing.Size(37, 25)
        Me.btnPostGISEdit.TabIndex = 12
        Me.btnPostGISEdit.Text = "Edit"
        Me.btnPostGISEdit.UseVisualStyleBackColor = True
        '
        'btnPostGISBrowse
        '
        Me.btnPostGISBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPostGISBrowse.Location = New System.Drawing.Point(843, 29)
        Me.btnPostGISBrowse.Name = "btnPostGISBrowse"
        Me.btnPostGISBrowse.Size = New System.Drawing.Size(37, 25)
        Me.btnPostGISBrowse.TabIndex = 11
        Me.btnPostGISBrowse.Text = ".."
        Me.btnPostGISBrowse.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(7, 19)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(80, 13)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Connection File"
        '
        'txtPostGISconnection
        '
        Me.txtPostGISconnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPostGISconnection.Location = New System.Drawing.Point(10, 32)
        Me.txtPostGISconnection.Name = "txtPostGISconnection"
        Me.txtPostGISconnection.Size = New System.Drawing.Size(830, 20)
        Me.txtPostGISconnection.TabIndex = 3
        '
        'groupOracleConnection
        '
        Me.groupOracleConnection.Controls.Add(Me.btnOracleEdit)
        Me.groupOracleConnection.Controls.Add(Me.btnOracleSelect)
        Me.groupOracleConnection.Controls.Add(Me.Label13)
        Me.groupOracleConnection.Controls.Add(Me.txtOracleConnection)
        Me.groupOracleConnection.Location = New System.Drawing.Point(594, 263)
        Me.groupOracleConnection.Name = "groupOracleConnection"
        Me.groupOracleConnection.Size = New System.Drawing.Size(362, 68)
        Me.groupOracleConnection.TabIndex = 31
        Me.groupOracleConnection.TabStop = False
        Me.groupOracleConnection.Text = "Oracle DB Connection Details"
        Me.groupOracleConnection.Visible = False
        '
        'btnOracleEdit
        '
        Me.btnOracleEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOracleEdit.Location = New System.Drawing.Point(319, 29)
        Me.btnOracleEdit.Name = "btnOracleEdit"
        Me.btnOracleEdit.Size = New System.Drawing.Size(37, 25)
        Me.btnOracleEdit.TabIndex = 12
        Me.btnOracleEdit.Text = "Edit"
        Me.btnOracleEdit.UseVisualStyleBackColor = True
        '
        'btnOracleSelect
        '
        Me.btnOracleSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOracleSelect.Location = New System.Drawing.Point(277, 29)
        Me.btnOracleSelect.Name = "btnOracleSelect"
        Me.btnOracleSelect.Size = New System.Drawing.Size(37, 25)
        Me.btnOracleSelect.TabIndex = 11
        Me.btnOracleSelect.Text = ".."
        Me.btnOracleSelect.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 19)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(80, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Connection File"
        '
        'txtOracleConnection
        '
        Me.txtOracleConnection.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtOracleConnection.Location = New System.Drawing.Point(10, 32)
        Me.txtOracleConnection.Name = "txtOracleConnection"
        Me.txtOracleConnection.Size = New System.Drawing.Size(264, 20)
        Me.txtOracleConnection.TabIndex = 3
        '
        'grpInspectionFields
        '
        Me.grpInspectionFields.Controls.Add(Me.Label17)
        Me.grpInspectionFields.Controls.Add(Me.txtInspectionDetails)
        Me.grpInspectionFields.Controls.Add(Me.Label16)
        Me.grpInspectionFields.Controls.Add(Me.Label15)
        Me.grpInspectionFields.Controls.Add(Me.txtHistoryFields)
        Me.grpInspectionFields.Controls.Add(Me.Label14)
        Me.grpInspectionFields.Location = New System.Drawing.Point(12, 240)
        Me.grpInspectionFields.Name = "grpInspectionFields"
        Me.grpInspectionFields.Size = New System.Drawing.Size(482, 113)
        Me.grpInspectionFields.TabIndex = 32
        Me.grpInspectionFields.TabStop = False
        Me.grpInspectionFields.Text = "Optional 'Inspection'  details"
        Me.grpInspectionFields.Visible = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Enabled = False
        Me.Label17.Location = New System.Drawing.Point(296, 90)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(183, 13)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "(eg tblAsset,GullyID,LatestInspection)"
        '
        'txtInspectionDetails
        '
        Me.txtInspectionDetails.Location = New System.Drawing.Point(8, 87)
        Me.txtInspectionDetails.Name = "txtInspectionDetails"
        Me.txtInspectionDetails.Size = New System.Drawing.Size(282, 20)
        Me.txtInspectionDetails.TabIndex = 31
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(5, 69)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(438, 13)
        Me.Label16.TabIndex = 30
        Me.Label16.Text = "Automated LatestInspection Management (Asset Table / FOID / LastestInspection ID " & _
            "Field)"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Enabled = False
        Me.Label15.Location = New System.Drawing.Point(296, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(175, 13)
        Me.Label15.TabIndex = 29
        Me.Label15.Text = "(eg InspID,DateInspected,SiltLevel)"
        '
        'txtHistoryFields
        '
        Me.txtHistoryFields.Location = New System.Drawing.Point(8, 38)
        Me.txtHistoryFields.Name = "txtHistoryFields"
        Me.txtHistoryFields.Size = New System.Drawing.Size(282, 20)
        Me.txtHistoryFields.TabIndex = 28
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(5, 22)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(101, 13)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "History display fields"
        '
        'lnkInspectionFields
        '
        Me.lnkInspectionFields.AutoSize = True
        Me.lnkInspectionFields.Location = New System.Drawing.Point(12, 218)
        Me.lnkInspectionFields.Name = "lnkInspectionFields"
        Me.lnkInspectionFields.Size = New System.Drawing.Size(240, 13)
        Me.lnkInspectionFields.TabIndex = 33
        Me.lnkInspectionFields.TabStop = True
        Me.lnkInspectionFields.Text = "Setup Optional 'Inspection' Management relations"
        '
        'lnkCreateTable
        '
        Me.lnkCreateTable.AutoSize = True
        Me.lnkCreateTable.Location = New System.Drawing.Point(321, 141)
        Me.lnkCreateTable.Name = "lnkCreateTable"
        Me.lnkCreateTable.Size = New System.Drawing.Size(68, 13)
        Me.lnkCreateTable.TabIndex = 34
        Me.lnkCreateTable.TabStop = True
        Me.lnkCreateTable.Text = "Create Table"
        Me.lnkCreateTable.Visible = False
        '
        'lstExistingFeatures
        '
        Me.lstExistingFeatures.FormattingEnabled = True
        Me.lstExistingFeatures.Location = New System.Drawing.Point(415, 12)
        Me.lstExistingFeatures.Name = "lstExistingFeatures"
        Me.lstExistingFeatures.Size = New System.Drawing.Size(156, 56)
        Me.lstExistingFeatures.TabIndex = 35
        Me.lstExistingFeatures.Visible = False
        '
        'groupSQLite
        '
        Me.groupSQLite.Controls.Add(Me.lnkCreateSQLite)
        Me.groupSQLite.Controls.Add(Me.btnSQLiteSelect)
        Me.groupSQLite.Controls.Add(Me.Label18)
        Me.groupSQLite.Controls.Add(Me.txtSQLite)
        Me.groupSQLite.Location = New System.Drawing.Point(594, 337)
        Me.groupSQLite.Name = "groupSQLite"
        Me.groupSQLite.Size = New System.Drawing.Size(367, 68)
        Me.groupSQLite.TabIndex = 36
        Me.groupSQLite.TabStop = False
        Me.groupSQLite.Text = "SQLite Connection Details"
        Me.groupSQLite.Visible = False
        '
        'lnkCreateSQLite
        '
        Me.lnkCreateSQLite.AutoSize = True
        Me.lnkCreateSQLite.Location = New System.Drawing.Point(231, 19)
        Me.lnkCreateSQLite.Name = "lnkCreateSQLite"
        Me.lnkCreateSQLite.Size = New System.Drawing.Size(87, 13)
        Me.lnkCreateSQLite.TabIndex = 12
        Me.lnkCreateSQLite.TabStop = True
        Me.lnkCreateSQLite.Text = "Create Database"
        Me.lnkCreateSQLite.Visible = False
        '
        'btnSQLiteSelect
        '
        Me.btnSQLiteSelect.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSQLiteSelect.Location = New System.Drawing.Point(324, 32)
        Me.btnSQLiteSelect.Name = "btnSQLiteSelect"
        Me.btnSQLiteSelect.Size = New System.Drawing.Size(37, 25)
        Me.btnSQLiteSelect.TabIndex = 11
        Me.btnSQLiteSelect.Text = ".."
        Me.btnSQLiteSelect.UseVisualStyleBackColor = True
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(7, 19)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(133, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Spacialite / SQLite DB File"
        '
        'txtSQLite
        '
        Me.txtSQLite.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSQLite.Location = New System.Drawing.Point(10, 35)
        Me.txtSQLite.Name = "txtSQLite"
        Me.txtSQLite.Size = New System.Drawing.Size(308, 20)
        Me.txtSQLite.TabIndex = 3
        '
        'frmSourceManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1067, 402)
        Me.Controls.Add(Me.groupSQLite)
        Me.Controls.Add(Me.lstExistingFeatures)
        Me.Controls.Add(Me.lnkCreateTable)
        Me.Controls.Add(Me.lnkInspectionFields)
        Me.Controls.Add(Me.grpInspectionFields)
        Me.Controls.Add(Me.groupOracleConnection)
        Me.Controls.Add(Me.groupSQLconnection)
        Me.Controls.Add(Me.groupPostGIS)
        Me.Controls.Add(Me.groupESRI)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtGEOMfields)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtFOIDfield)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.txtNewSource)
        Me.Controls.Add(Me.groupAccess)
        Me.Controls.Add(Me.cboDataSources)
        Me.Controls.Add(Me.lnkTest)
        Me.Controls.Add(Me.cboSourceType)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtTable)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblTableExample)
        Me.Name = "frmSourceManager"
        Me.Text = "K-CalteNor"
        Me.groupAccess.ResumeLayout(False)
        Me.groupAccess.PerformLayout()
        Me.groupSQLconnection.ResumeLayout(False)
        Me.groupSQLconnection.PerformLayout()
        Me.groupESRI.ResumeLayout(False)
        Me.groupESRI.PerformLayout()
        Me.groupPostGIS.ResumeLayout(False)
        Me.groupPostGIS.PerformLayout()
        Me.groupOracleConnection.ResumeLayout(False)
        Me.groupOracleConnection.PerformLayout()
        Me.grpInspectionFields.ResumeLayout(False)
        Me.grpInspectionFields.PerformLayout()
        Me.groupSQLite.ResumeLayout(False)
        Me.groupSQLite.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtTable As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cboSourceType As System.Windows.Forms.ComboBox
    Friend WithEvents cboDataSources As System.Windows.Forms.ComboBox
    Friend WithEvents lnkTest As System.Windows.Forms.LinkLabel
    Friend WithEvents groupAccess As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtMDB As System.Windows.Forms.TextBox
    Friend WithEvents btnSelect As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents lblTableExample As System.Windows.Forms.Label
    Friend WithEvents groupSQLconnection As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelectSQL As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtSQLconnection As System.Windows.Forms.TextBox
    Friend WithEvents btnSQLedit As System.Windows.Forms.Button
    Friend WithEvents txtNewSource As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFOIDfield As System.Windows.Forms.TextBox
    Friend WithEvents txtGEOMfields As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents groupESRI As System.Windows.Forms.GroupBox
    Friend WithEvents btnMXDsearch As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtMXD As System.Windows.Forms.TextBox
    Friend WithEvents groupPostGIS As System.Windows.Forms.GroupBox
    Friend WithEvents btnPostGISEdit As System.Windows.Forms.Button
    Friend WithEvents btnPostGISBrowse As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtPostGISconnection As System.Windows.Forms.TextBox
    Friend WithEvents groupOracleConnection As System.Windows.Forms.GroupBox
    Friend WithEvents btnOracleEdit As System.Windows.Forms.Button
    Friend WithEvents btnOracleSelect As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtOracleConnection As System.Windows.Forms.TextBox
    Friend WithEvents grpInspectionFields As System.Windows.Forms.GroupBox
    Friend WithEvents txtInspectionDetails As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtHistoryFields As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lnkInspectionFields As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCreate As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkCreateTable As System.Windows.Forms.LinkLabel
    Friend WithEvents lstExistingFeatures As System.Windows.Forms.ListBox
    Friend WithEvents groupSQLite As System.Windows.Forms.GroupBox
    Friend WithEvents lnkCreateSQLite As System.Windows.Forms.LinkLabel
    Friend WithEvents btnSQLiteSelect As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtSQLite As System.Windows.Forms.TextBox

End Class
