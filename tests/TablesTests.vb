Imports System.Data
Imports Xunit

Public Class TablesTests
    <Fact>
    Public Sub BooksInStockAreAddedFoundAndRemoved()
        Dim ds As New DataSet18()
        ' The second book uses year 2025, so its row differs from the first in more than the
        ' number.
        ds.T_Inventario.AddT_InventarioRow("2026", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "3", "Literatura", "LIT-001", "Bachillerato", "Quinto", "A", "Prof. Ruiz", "2026-02-01")
        ds.T_Inventario.AddT_InventarioRow("2025", "Algebra", "A. Baldor", "Cultural", "5", "Matematica", "MAT-014", "Ciencias", "Cuarto", "B", "Prof. Diaz", "2026-02-02")
        Dim book = ds.T_Inventario.FindByNo_Registro(1)
        Assert.Equal(1, book.No_Registro)
        ' Expected values follow AddT_InventarioRow's argument order, so each position maps an
        ' argument to its property. The fifth argument, "5", lands in Cantidad, which is text.
        Assert.Equal({"2025", "Algebra", "A. Baldor", "Cultural", "5", "Matematica", "MAT-014", "Ciencias", "Cuarto", "B", "Prof. Diaz", "2026-02-02"},
                     {book.Anio_Electivo, book.Nombre_del_Libro, book.Nombre_del_Autor, book.Editorial, book.Cantidad, book.Materia, book.Codigo_del_Libro, book.Modalidad, book.Curso, book.Seccion, book.Registrado_por, book.Fecha_de_Registro})
        ds.T_Inventario.RemoveT_InventarioRow(book)
        ' After removal, number 1 finds nothing while number 0 still finds the first book.
        Assert.Null(ds.T_Inventario.FindByNo_Registro(1))
        Assert.Equal("Cien anios de soledad", ds.T_Inventario.FindByNo_Registro(0).Nombre_del_Libro)
    End Sub

    <Fact>
    Public Sub LoansAreAddedFoundAndRemoved()
        Dim ds As New DataSet18()
        ds.T_Prestamos.AddT_PrestamosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "LIT-001", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "Literatura", "Prof. Ruiz", "2026-03-02")
        ds.T_Prestamos.AddT_PrestamosRow("2025", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Diaz", "2026-03-03")
        Dim loan = ds.T_Prestamos.FindByNo_Prestamo(1)
        Assert.Equal(1, loan.No_Prestamo)
        ' Here the twelfth argument lands in Entregado_por and the thirteenth in
        ' Fecha_de_Prestamo.
        Assert.Equal({"2025", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Diaz", "2026-03-03"},
                     {loan.Anio_Electivo, loan.Nombre_del_Alumno, loan.RNE_del_Alumno, loan.Modalidad, loan.Curso, loan.Seccion, loan.Codigo_del_Libro, loan.Nombre_del_Libro, loan.Nombre_del_Autor, loan.Editorial, loan.Materia, loan.Entregado_por, loan.Fecha_de_Prestamo})
        ds.T_Prestamos.RemoveT_PrestamosRow(loan)
        Assert.Null(ds.T_Prestamos.FindByNo_Prestamo(1))
        Assert.Equal("Ana Torres", ds.T_Prestamos.FindByNo_Prestamo(0).Nombre_del_Alumno)
    End Sub

    <Fact>
    Public Sub BooksHandedBackAreAddedFoundAndRemoved()
        Dim ds As New DataSet18()
        ds.T_Entregas.AddT_EntregasRow("2026", "Ana Torres", "Bachillerato", "Quinto", "A", "RNE-1001", "LIT-001", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "Literatura", "Prof. Ruiz", "2026-03-16")
        ds.T_Entregas.AddT_EntregasRow("2025", "Luis Mejia", "Ciencias", "Cuarto", "B", "RNE-1002", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Diaz", "2026-03-09")
        Dim handedBack = ds.T_Entregas.FindByNo_Entrega(1)
        Assert.Equal(1, handedBack.No_Entrega)
        ' The return table takes its arguments in a different order from loans. Modalidad, Curso
        ' and Seccion come before RNE_del_Alumno, which is sixth, and the twelfth argument is
        ' Recibido_por.
        Assert.Equal({"2025", "Luis Mejia", "Ciencias", "Cuarto", "B", "RNE-1002", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Diaz", "2026-03-09"},
                     {handedBack.Anio_Electivo, handedBack.Nombre_del_Alumno, handedBack.Modalidad, handedBack.Curso, handedBack.Seccion, handedBack.RNE_del_Alumno, handedBack.Codigo_del_Libro, handedBack.Nombre_del_Libro, handedBack.Nombre_del_Autor, handedBack.Editorial, handedBack.Materia, handedBack.Recibido_por, handedBack.Fecha_de_Entrega})
        ds.T_Entregas.RemoveT_EntregasRow(handedBack)
        Assert.Null(ds.T_Entregas.FindByNo_Entrega(1))
        Assert.Equal("Ana Torres", ds.T_Entregas.FindByNo_Entrega(0).Nombre_del_Alumno)
    End Sub

    <Fact>
    Public Sub EmptyFieldsReportNullAndRefuseToBeRead()
        Dim ds As New DataSet18()
        ' Only two columns are set and the rest stay DBNull, yet the table still accepts the row.
        Dim student = ds.T_Alumnos.NewT_AlumnosRow()
        student.Nombre_del_Alumno = "Ana Torres"
        student.Seccion = "A"
        ds.T_Alumnos.AddT_AlumnosRow(student)

        ' IsCursoNull reports the empty field. Reading Curso itself throws StrongTypingException
        ' naming the column and table, so callers check first.
        Assert.True(student.IsCursoNull())
        Dim e = Assert.Throws(Of StrongTypingException)(Function() student.Curso)
        Assert.Equal("The value for column 'Curso' in table 'T_Alumnos' is DBNull.", e.Message)

        Assert.False(student.IsNombre_del_AlumnoNull())
        ' SetNombre_del_AlumnoNull turns a filled field back to DBNull.
        student.SetNombre_del_AlumnoNull()
        Assert.True(student.IsNombre_del_AlumnoNull())
    End Sub

    <Fact>
    Public Sub TableRulesRefuseLongTextRepeatedNumbersAndNumberChanges()
        Dim ds = Sample.Filled()
        ' Number 0 is the sample's Cien anios de soledad.
        Dim book = ds.T_Inventario.FindByNo_Registro(0)

        ' Text columns take at most 255 characters: 256 throws ArgumentException at assignment,
        ' while 255 is stored.
        Assert.Throws(Of ArgumentException)(Sub() book.Nombre_del_Libro = New String("x"c, 256))
        book.Nombre_del_Libro = New String("x"c, 255)

        Dim repeated = ds.T_Inventario.NewT_InventarioRow()
        ' Assigning the number works while the row is still detached. Adding it clashes with
        ' sample row 1, so the unique key throws ConstraintException.
        repeated.No_Registro = 1
        Assert.Throws(Of ConstraintException)(Sub() ds.T_Inventario.AddT_InventarioRow(repeated))

        ' Once a row is in the table, its number is read-only.
        Assert.Throws(Of ReadOnlyException)(Sub() book.No_Registro = 7)
    End Sub

    <Fact>
    Public Sub LoanEventsCarryTheTypedRowAndAction()
        Dim ds As New DataSet18()
        Dim seen As New List(Of String)
        Dim rows As New List(Of DataSet18.T_PrestamosRow)
        ' Each handler logs its own label plus the event action and keeps the row, so order and
        ' identity can be checked together.
        Dim record = Sub(name As String, e As DataSet18.T_PrestamosRowChangeEvent)
                         seen.Add(name & " " & e.Action.ToString())
                         rows.Add(e.Row)
                     End Sub
        AddHandler ds.T_Prestamos.T_PrestamosRowChanging, Sub(s, e) record("Changing", e)
        AddHandler ds.T_Prestamos.T_PrestamosRowChanged, Sub(s, e) record("Changed", e)
        AddHandler ds.T_Prestamos.T_PrestamosRowDeleting, Sub(s, e) record("Deleting", e)
        AddHandler ds.T_Prestamos.T_PrestamosRowDeleted, Sub(s, e) record("Deleted", e)

        ' Adding fires Changing then Changed with Add. Changing one field fires that pair once
        ' with Change, and Delete fires Deleting then Deleted.
        Dim loan = ds.T_Prestamos.AddT_PrestamosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "LIT-001", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "Literatura", "Prof. Ruiz", "2026-03-02")
        loan.Entregado_por = "Prof. Diaz"
        loan.Delete()

        Assert.Equal({"Changing Add", "Changed Add", "Changing Change", "Changed Change", "Deleting Delete", "Deleted Delete"}, seen)
        ' Every event hands over the same typed row object that was added.
        Assert.All(rows, Sub(r) Assert.Same(loan, r))
    End Sub

    <Fact>
    Public Sub RemovingATableLeavesOnlyItsTypedPropertyEmpty()
        Dim ds As New DataSet18()
        ' Removing the table by name from Tables leaves T_Entregas returning Nothing, while the
        ' other three typed properties still return their tables.
        ds.Tables.Remove("T_Entregas")
        Assert.Null(ds.T_Entregas)
        Assert.NotNull(ds.T_Alumnos)
        Assert.NotNull(ds.T_Inventario)
        Assert.NotNull(ds.T_Prestamos)
    End Sub
End Class
