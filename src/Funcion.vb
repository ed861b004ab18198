Namespace Funcion

    Public Class Funcion

        ''' <summary>
        ''' MAX(campo) + 1 of tabla on the open connection, which stays open; 0 when tabla has no rows.
        ''' </summary>
        Public Function MaximoMas1(ByVal campo As String, ByVal tabla As String, ByVal cnn As SqlClient.SqlConnection) As Long
            Dim cmd As New SqlClient.SqlCommand("SELECT COALESCE(MAX(" & campo & ") + 1, 0) FROM " & tabla, cnn)
            Return CLng(cmd.ExecuteScalar())
        End Function

    End Class

End Namespace
