''' <summary>
''' Runs one pass over TipoTransporte for company "1". It inserts two rows and lists their codes,
''' then modifies the first listed code and shows it through DsRecorrerDescripcion. Last, it deletes
''' that code and lists again. Mostrar prints every row as its comma-joined fields.
''' </summary>
Module Ejemplo

    Sub Main()
        Dim tipo As New SentTipoTransporte.TipoTransporte
        Console.WriteLine("Insertar: " & tipo.Insertar(1, "1", "10", "Camion"))
        Console.WriteLine("Insertar: " & tipo.Insertar(1, "1", "20", "Barco"))
        Dim codigos = tipo.DsRecorrerCodigo(1).Tables(0)
        Mostrar("DsRecorrerCodigo", codigos)
        ' The first column of the first listed row is the code that the later calls use.
        Dim codigo As Long = codigos.Rows(0)(0)
        Console.WriteLine("Modificar: " & tipo.Modificar(codigo, 2, "10", "Camion grande"))
        Mostrar("DsRecorrerDescripcion", tipo.DsRecorrerDescripcion(codigo, 1).Tables(0))
        Console.WriteLine("Eliminar: " & tipo.Eliminar(CStr(codigo)))
        Mostrar("DsRecorrerCodigo", tipo.DsRecorrerCodigo(1).Tables(0))
    End Sub

    Sub Mostrar(ByVal trabajo As String, ByVal tabla As DataTable)
        Console.WriteLine(trabajo & ":")
        For Each fila As DataRow In tabla.Rows
            Console.WriteLine("  " & String.Join(", ", fila.ItemArray))
        Next
    End Sub

End Module
