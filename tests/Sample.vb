Imports System.Data
Imports Xunit

' Made-up records for the tests: two rows in each of DataSet18's tables.
Module Sample
    ''' <summary>
    ''' Builds a fresh data set on every call, so no test sees another test's changes. Each table
    ''' gets numbers 0 and 1, and the second loan's Entregado_por is Prof. Diaz, which
    ''' FormatterRoundTripsTheDataSetAndOneTable reads back.
    ''' </summary>
    Function Filled() As DataSet18
        Dim ds As New DataSet18()
        ds.T_Alumnos.AddT_AlumnosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "Prof. Ruiz", "2026-02-03")
        ds.T_Alumnos.AddT_AlumnosRow("2026", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "Prof. Diaz", "2026-02-04")
        ds.T_Inventario.AddT_InventarioRow("2026", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "3", "Literatura", "LIT-001", "Bachillerato", "Quinto", "A", "Prof. Ruiz", "2026-02-01")
        ds.T_Inventario.AddT_InventarioRow("2026", "Algebra", "A. Baldor", "Cultural", "5", "Matematica", "MAT-014", "Ciencias", "Cuarto", "B", "Prof. Diaz", "2026-02-01")
        ds.T_Prestamos.AddT_PrestamosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "LIT-001", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "Literatura", "Prof. Ruiz", "2026-03-02")
        ds.T_Prestamos.AddT_PrestamosRow("2026", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Diaz", "2026-03-02")
        ds.T_Entregas.AddT_EntregasRow("2026", "Luis Mejia", "Ciencias", "Cuarto", "B", "RNE-1002", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Diaz", "2026-03-09")
        ds.T_Entregas.AddT_EntregasRow("2026", "Ana Torres", "Bachillerato", "Quinto", "A", "RNE-1001", "LIT-001", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "Literatura", "Prof. Ruiz", "2026-03-16")
        Return ds
    End Function

    ' The copy holds the same rows, in its typed tables.
    Sub AssertSameRows(expected As DataSet18, actual As DataSet18)
        ' Each typed table is a DataTable, so these calls go to the overload below, once per
        ' table.
        AssertSameRows(expected.T_Alumnos, actual.T_Alumnos)
        AssertSameRows(expected.T_Inventario, actual.T_Inventario)
        AssertSameRows(expected.T_Prestamos, actual.T_Prestamos)
        AssertSameRows(expected.T_Entregas, actual.T_Entregas)
    End Sub

    ''' <summary>
    ''' Compares rows by index, so both tables must hold them in the same order. ItemArray includes
    ''' the numbered key column, so the numbers must survive as well.
    ''' </summary>
    Sub AssertSameRows(expected As DataTable, actual As DataTable)
        Assert.NotNull(actual)
        ' IsType wants the exact type, here and for each row below, so a plain DataTable or
        ' DataRow coming back in place of the typed one fails.
        Assert.IsType(expected.GetType(), actual)
        ' An empty expected table would let the loop pass with nothing checked, so it is refused.
        Assert.NotEqual(0, expected.Rows.Count)
        Assert.Equal(expected.Rows.Count, actual.Rows.Count)
        For i = 0 To expected.Rows.Count - 1
            Assert.IsType(expected.Rows(i).GetType(), actual.Rows(i))
            Assert.Equal(expected.Rows(i).ItemArray, actual.Rows(i).ItemArray)
        Next
    End Sub
End Module
