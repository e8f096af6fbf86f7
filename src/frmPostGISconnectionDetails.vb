''' <summary>
''' PostGIS variant of the SQL connection-details form, with its own title.
''' </summary>
Public Class frmPostGISconnectionDetails
    Inherits frmSQLconnectionDetails

    Public Sub New()
        Me.Text = "Quantum / PostGIS Connection Details"
    End Sub

End Class
