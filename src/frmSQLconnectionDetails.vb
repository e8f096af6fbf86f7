''' <summary>
''' Edits one connection file, "server;database;user;password". The PostGIS and Oracle forms
''' inherit it and set only their own title.
''' </summary>
Public Class frmSQLconnectionDetails

    Private sConnectionFile As String = ""

    ''' <summary>
    ''' A file that does not exist yet gives empty boxes.
    ''' </summary>
    Public Sub LoadConfig(ByVal sFile As String)
        sConnectionFile = sFile
        Dim sDetails As String = ReadCompleteFile(sFile)
        txtServer.Text = getCSVField(0, sDetails, ";")
        txtDatabase.Text = getCSVField(1, sDetails, ";")
        txtUser.Text = getCSVField(2, sDetails, ";")
        txtPassword.Text = getCSVField(3, sDetails, ";")
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If sConnectionFile = "" Then
            MsgBox("No connection file to save")
            Exit Sub
        End If
        Call WriteCompleteFile(sConnectionFile, txtServer.Text & ";" & txtDatabase.Text & ";" & txtUser.Text & ";" & txtPassword.Text)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
