Namespace BD

    ''' <summary>
    ''' Opens and closes the SQL Server connection whose string is in the environment variable
    ''' TIPOTRANSPORTE_CONEXION.
    ''' </summary>
    Public Class ABD

        Public Function Abrir() As SqlClient.SqlConnection
            Dim cnn As New SqlClient.SqlConnection(Environment.GetEnvironmentVariable("TIPOTRANSPORTE_CONEXION"))
            cnn.Open()
            Return cnn
        End Function

        Public Sub Cerrar(ByVal cnn As SqlClient.SqlConnection)
            cnn.Close()
        End Sub

    End Class

End Namespace
