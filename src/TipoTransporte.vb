''' <summary>
''' Stores and reads transport-type rows in the TIPOTRANSPORTE table through ADO.NET. Each method
''' opens a connection with ser.Abrir, runs one command or adapter fill, and passes the connection
''' to ser.Cerrar in a Finally block, so it is closed whether the work succeeds or throws. The write
''' methods show the exception text in a message box and return False rather than rethrowing.
''' DsRecorrerCodigo lists a company's keys, and DsRecorrerDescripcion loads one row's fields by key
''' and company.
''' </summary>
Public Class TipoTransporte

    Dim sql As String
    Dim ser As New BD.ABD
    Dim max As New Funcion.Funcion
    Dim cmd As SqlClient.SqlCommand
    Dim ds As DataSet
    Dim dr As SqlClient.SqlDataReader
    Dim da As SqlClient.SqlDataAdapter
    Dim cnn As SqlClient.SqlConnection
    Private strFecha As String
    Private formato As New System.Globalization.CultureInfo("es-PY", True)
    Private fecha As Date
    Private b As Date

    
#Region "Insertar"

    Public Function Insertar(ByVal codUsuario As Integer, ByVal codEmpresa As String, ByVal numTipoTransporte As String, ByVal desTipoTransporte As String) As Boolean

        cnn = ser.Abrir

        Try

            ' The new key is whatever max.MaximoMas1 returns for the key column and table on this
            ' open connection, and a result of 0 is replaced by 1.
            Dim pri As Long = max.MaximoMas1("CODTRANSPORTE", "TIPOTRANSPORTE", cnn)

            If pri = 0 Then
                pri = 1
            End If

            sql = "INSERT INTO TIPOTRANSPORTE(CODTRANSPORTE, CODUSUARIO, CODEMPRESA, NUMTRANSPORTE, DESTRANSPORTE) VALUES( " & pri & ", " & codUsuario & ", @codEmpresa, @numTransporte, @desTransporte)"

            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@codEmpresa", codEmpresa)
            ' A Nothing argument becomes an empty string, so each parameter carries a value when
            ' the command runs.
            cmd.Parameters.AddWithValue("@numTransporte", If(numTipoTransporte, ""))
            cmd.Parameters.AddWithValue("@desTransporte", If(desTipoTransporte, ""))
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            ' The Finally block still closes the connection before False reaches the caller.
            MsgBox(ex.ToString)
            Return False

        Finally
            ser.Cerrar(cnn)
        End Try

        Return True

    End Function
#End Region

#Region "Eliminar"
    ''' <summary>
    ''' Matches on the key alone, with no company filter. The affected-row count is ignored, so
    ''' deleting a missing key still returns True.
    ''' </summary>
    Public Function Eliminar(ByVal codigo As String) As Boolean
        cnn = ser.Abrir

        Try
            sql = "DELETE FROM TIPOTRANSPORTE WHERE CODTRANSPORTE = @codigo"
            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@codigo", codigo)
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False

        Finally
            ser.Cerrar(cnn)
        End Try

        Return True

    End Function
#End Region

#Region "Modificar"

    ''' <summary>
    ''' The key and company stay unchanged. As in Eliminar, a key that matches no row still returns
    ''' True.
    ''' </summary>
    Public Function Modificar(ByVal codTipoTransporte As Long, ByVal codUsuario As Integer, ByVal numTipoTransporte As String, ByVal desTipotransporte As String) As Boolean

        cnn = ser.Abrir

        Try
            sql = "UPDATE TIPOTRANSPORTE SET CODUSUARIO = " & codUsuario & ", NUMTRANSPORTE = @numTransporte, DESTRANSPORTE = @desTransporte WHERE CODTRANSPORTE = " & codTipoTransporte

            cmd = New SqlClient.SqlCommand(sql, cnn)
            cmd.Parameters.AddWithValue("@numTransporte", If(numTipoTransporte, ""))
            cmd.Parameters.AddWithValue("@desTransporte", If(desTipotransporte, ""))
            cmd.ExecuteNonQuery()

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False

        Finally
            ser.Cerrar(cnn)
        End Try

        Return True

    End Function
#End Region

#Region "Llenar dataset desde al datagrid"

    Public Function DsRecorrerCodigo(ByVal cod_empresa As Long) As DataSet

        cnn = ser.Abrir()
        ' There is no Catch, so a failed fill reaches the caller after the connection is closed.
        da = New SqlClient.SqlDataAdapter("SELECT CODTRANSPORTE FROM TIPOTRANSPORTE WHERE CODEMPRESA = " & cod_empresa, cnn)
        ds = New DataSet
        Try
            da.Fill(ds)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds

    End Function

    Public Function DsRecorrerDescripcion(ByVal codigo_de_busqueda As Long, ByVal cod_empresa As Long) As DataSet
        cnn = ser.Abrir()

        ' RTRIM strips trailing spaces in the query, so callers receive already trimmed text.
        da = New SqlClient.SqlDataAdapter("SELECT CODUSUARIO, RTRIM(DESTRANSPORTE) AS DESTRANSPORTE, RTRIM(NUMTRANSPORTE) AS NUMTRANSPORTE FROM TIPOTRANSPORTE WHERE CODTRANSPORTE = " & codigo_de_busqueda & " AND CODEMPRESA = " & cod_empresa & " ", cnn)
        Try
            ' If Fill throws, the message box is shown and this DataSet is still returned,
            ' possibly empty.
            ds = New DataSet
            da.Fill(ds)
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ser.Cerrar(cnn)
        End Try
        Return ds
    End Function

#End Region


End Class
