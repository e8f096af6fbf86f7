''' <summary>
''' Oracle variant of the SQL connection-details form, with its own title.
''' </summary>
Public Class frmOracleConnectionDetails
    Inherits frmSQLconnectionDetails

    Public Sub New()
        Me.Text = "Oracle DB Connection Details"
    End Sub

End Class
