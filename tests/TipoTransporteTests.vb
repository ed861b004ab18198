' Runs against the SQL Server stand-in started with a new database; each test has its own company.
Public Class TipoTransporteTests

    Private ReadOnly tipo As New TipoTransporte
    Private Shared ReadOnly primerCodigo As Long

    ''' <summary>
    ''' Runs once before any test and puts one row under company 1, so primerCodigo is the first
    ''' code listed for it.
    ''' </summary>
    Shared Sub New()
        Call New TipoTransporte().Insertar(1, "1", "1", "Primero")
        primerCodigo = Codigos(1)(0)
    End Sub

    ''' <summary>
    ''' First column of every row DsRecorrerCodigo returns for the company, as Long.
    ''' </summary>
    Private Shared Function Codigos(ByVal empresa As Long) As Long()
        Return (From r As DataRow In New TipoTransporte().DsRecorrerCodigo(empresa).Tables(0).Rows Select CLng(r(0))).ToArray()
    End Function

    ''' <summary>
    ''' Fields of the first row for this code and company; it throws when no row matches.
    ''' </summary>
    Private Function Fila(ByVal codigo As Long, ByVal empresa As Long) As Object()
        Return tipo.DsRecorrerDescripcion(codigo, empresa).Tables(0).Rows(0).ItemArray
    End Function

    <Fact>
    Public Sub Insertar()
        Assert.Equal(1L, primerCodigo)
        Assert.True(tipo.Insertar(5, "1", Nothing, Nothing))
        Assert.True(tipo.Insertar(5, "1", "2", "Dos"))
        Dim lista = Codigos(1)
        ' After the shared row, the two inserts are listed with codes one apart.
        Assert.Equal(lista(1) + 1, lista(2))
        ' Nothing passed for both text arguments reads back as empty strings.
        Assert.Equal(New Object() {5L, "", ""}, Fila(lista(1), 1))
    End Sub

    <Fact>
    Public Sub Modificar()
        tipo.Insertar(1, "2", "7", "Viejo")
        Dim codigo = Codigos(2)(0)
        Assert.True(tipo.Modificar(codigo, 9, "8", "Nuevo"))
        Assert.Equal(New Object() {9L, "Nuevo", "8"}, Fila(codigo, 2))
    End Sub

    <Fact>
    Public Sub Eliminar()
        tipo.Insertar(1, "3", "1", "Borrar")
        Assert.True(tipo.Eliminar(CStr(Codigos(3)(0))))
        Assert.Empty(Codigos(3))
        ' Deleting a code with no row still returns True.
        Assert.True(tipo.Eliminar("999999"))
    End Sub

    <Fact>
    Public Sub DsRecorrerCodigo()
        tipo.Insertar(1, "4", "1", "Cuatro")
        Assert.Single(Codigos(4))
    End Sub

    <Fact>
    Public Sub DsRecorrerDescripcion()
        tipo.Insertar(3, "5", "12  ", "Camion   ")
        Dim codigo = Codigos(5)(0)
        ' Trailing spaces in the text arguments are gone when read back.
        Assert.Equal(New Object() {3L, "Camion", "12"}, Fila(codigo, 5))
        ' The same code under another company gives no rows.
        Assert.Empty(tipo.DsRecorrerDescripcion(codigo, 6).Tables(0).Rows)
    End Sub

End Class
