' Stand-in for the point-of-sale system's POSControl library, which cannot be had here.
' Only the member that FrameMenu calls: List runs a query on the given connection and returns its rows.
Namespace POSControl
    Public Class CDBUtil
        Public Function List(ByVal query As String, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection) As DataTable
            Dim dt As New DataTable
            Dim adapter As New MySql.Data.MySqlClient.MySqlDataAdapter(query, objCnn)
            adapter.Fill(dt)
            Return dt
        End Function
    End Class
End Namespace
