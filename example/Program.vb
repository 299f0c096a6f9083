Imports System.Data
Imports Book_Provider

' Lends a book and takes one back with DataSet18, then writes the data set as XML.
Module Program
    Sub Main(args As String())
        Dim ds As New DataSet18()
        ' Students are numbered from 0 in the order they are added, as StudentsTests checks, so
        ' Ana Torres gets 0 and Luis Mejia gets 1.
        ds.T_Alumnos.AddT_AlumnosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "Prof. Ruiz", "2026-02-03")
        ds.T_Alumnos.AddT_AlumnosRow("2026", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "Prof. Ruiz", "2026-02-03")
        ds.T_Inventario.AddT_InventarioRow("2026", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "3", "Literatura", "LIT-001", "Bachillerato", "Quinto", "A", "Prof. Ruiz", "2026-02-01")
        ds.T_Inventario.AddT_InventarioRow("2026", "Algebra", "A. Baldor", "Cultural", "5", "Matematica", "MAT-014", "Ciencias", "Cuarto", "B", "Prof. Ruiz", "2026-02-01")
        ds.T_Prestamos.AddT_PrestamosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "LIT-001", "Cien anios de soledad", "G. Garcia Marquez", "Sudamericana", "Literatura", "Prof. Ruiz", "2026-03-02")
        ds.T_Entregas.AddT_EntregasRow("2026", "Luis Mejia", "Ciencias", "Cuarto", "B", "RNE-1002", "MAT-014", "Algebra", "A. Baldor", "Cultural", "Matematica", "Prof. Ruiz", "2026-03-09")

        ' Number 1 finds Luis Mejia, the second student. Find returns Nothing for an unused
        ' number, so the next line depends on the rows added above.
        Dim alumno = ds.T_Alumnos.FindByNo_Registro(1)
        Console.WriteLine($"Student {alumno.No_Registro}: {alumno.Nombre_del_Alumno} ({alumno.RNE_del_Alumno}), {alumno.Curso} {alumno.Seccion}")
        ' Number 0 is the first book added, so this prints Cien anios de soledad with its stock
        ' text of 3.
        Dim libro = ds.T_Inventario.FindByNo_Registro(0)
        Console.WriteLine($"Book {libro.No_Registro}: {libro.Nombre_del_Libro} by {libro.Nombre_del_Autor}, {libro.Cantidad} in stock")
        ' Loan and return tables each count from 0 on their own, separate from the student and
        ' book numbers.
        Dim prestamo = ds.T_Prestamos.FindByNo_Prestamo(0)
        Console.WriteLine($"Loan {prestamo.No_Prestamo}: {prestamo.Nombre_del_Libro} to {prestamo.Nombre_del_Alumno} on {prestamo.Fecha_de_Prestamo}")
        Dim entrega = ds.T_Entregas.FindByNo_Entrega(0)
        Console.WriteLine($"Return {entrega.No_Entrega}: {entrega.Nombre_del_Libro} from {entrega.Nombre_del_Alumno} on {entrega.Fecha_de_Entrega}")

        ' WriteSchema puts the schema inline with the rows, so a DataSet18 reading the file back
        ' gets its typed tables again, as SerializationTests checks. With no argument, the same
        ' XML goes to the console.
        If args.Length > 0 Then
            ds.WriteXml(args(0), XmlWriteMode.WriteSchema)
            Console.WriteLine($"Written to {args(0)}")
        Else
            ds.WriteXml(Console.Out, XmlWriteMode.WriteSchema)
        End If
    End Sub
End Module
