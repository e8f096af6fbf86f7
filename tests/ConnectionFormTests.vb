''' <summary>
''' Checks the connection-details forms against the files they edit. The first test opens the SQL
''' box from the source manager's edit button and reads the four fields loaded from the sample file.
''' It then changes the database and saves, expecting only that field rewritten. The second shows
''' the Oracle form alone: saving before LoadConfig raises a box, an absent file loads four empty
''' fields, and saving two filled fields writes "dbhost;ORCL;;", keeping the empty positions.
''' </summary>
Public Class ConnectionFormTests
    Inherits Sandbox

    <Fact>
    Public Sub EditSavesTheConnectionFileWithTheChangedField()
        Dim frm = Shown(Of frmSourceManager)()
        Dim sSeen As String() = Nothing
        Dim sTitle As String = AnswerNextBox(Sub() frm.btnSQLedit.PerformClick(),
                                             Sub(box)
                                                 Dim details = DirectCast(box, frmSQLconnectionDetails)
                                                 sSeen = {details.txtServer.Text, details.txtDatabase.Text, details.txtUser.Text, details.txtPassword.Text}
                                                 details.txtDatabase.Text = "K-Trees"
                                                 details.btnSave.PerformClick()
                                             End Sub)
        Assert.Equal("Microsoft SQL Connection Details", sTitle)
        Assert.Equal({"localhost\DALDARIX", "K-Assets", "sa", "<password>"}, sSeen)
        Assert.Equal("localhost\DALDARIX;K-Trees;sa;<password>", IO.File.ReadAllText(DesktopData & "/ExampleConnection.sqlconnection"))
    End Sub

    <Fact>
    Public Sub ANewFileStartsEmptyAndSaveCreatesIt()
        Dim details As New frmOracleConnectionDetails
        details.Show()
        Assert.Equal("Oracle DB Connection Details", details.Text)
        Assert.NotNull(AnswerNextBox(Sub() details.btnSave.PerformClick()))
        details.LoadConfig(Root & "\new.oracleconnection")
        Assert.Equal({"", "", "", ""}, {details.txtServer.Text, details.txtDatabase.Text, details.txtUser.Text, details.txtPassword.Text})
        details.txtServer.Text = "dbhost"
        details.txtDatabase.Text = "ORCL"
        details.btnSave.PerformClick()
        Assert.Equal("dbhost;ORCL;;", IO.File.ReadAllText(Root & "/new.oracleconnection"))
        details.Dispose()
    End Sub

End Class
