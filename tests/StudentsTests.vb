Imports Xunit

Public Class StudentsTests
    <Fact>
    Public Sub RegistersFindsListsAndRemovesStudents()
        Dim ds As New DataSet18()
        Dim ana = ds.T_Alumnos.AddT_AlumnosRow("2026", "Ana Torres", "RNE-1001", "Bachillerato", "Quinto", "A", "Prof. Ruiz", "2026-02-03")
        Dim luis = ds.T_Alumnos.AddT_AlumnosRow("2026", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "Prof. Diaz", "2026-02-04")
        ' Numbers start at 0 and rise by one for each added row.
        Assert.Equal(0, ana.No_Registro)
        Assert.Equal(1, luis.No_Registro)

        ' NewT_AlumnosRow makes a row with this table's columns but not yet in it, so the fields
        ' are set first and the row is added afterward.
        Dim sofia = ds.T_Alumnos.NewT_AlumnosRow()
        sofia.Anio_Electivo = "2026"
        sofia.Nombre_del_Alumno = "Sofia Lopez"
        sofia.RNE_del_Alumno = "RNE-1003"
        sofia.Modalidad = "Bachillerato"
        sofia.Curso = "Tercero"
        sofia.Seccion = "C"
        sofia.Registrado_por = "Prof. Ruiz"
        sofia.Fecha_de_Registro = "2026-02-05"
        ' The overload taking a built row adds it as it is. It then holds 2, the next number after
        ' Luis.
        ds.T_Alumnos.AddT_AlumnosRow(sofia)
        Assert.Equal(2, sofia.No_Registro)

        Dim found = ds.T_Alumnos.FindByNo_Registro(1)
        ' Same means Find returns the very row object that was added, not a copy.
        Assert.Same(luis, found)
        Assert.Equal({"2026", "Luis Mejia", "RNE-1002", "Ciencias", "Cuarto", "B", "Prof. Diaz", "2026-02-04"},
                     {found.Anio_Electivo, found.Nombre_del_Alumno, found.RNE_del_Alumno, found.Modalidad, found.Curso, found.Seccion, found.Registrado_por, found.Fecha_de_Registro})

        Assert.Equal(3, ds.T_Alumnos.Count)
        Dim names As New List(Of String)
        ' Rows come back in the order they were added.
        For Each row As DataSet18.T_AlumnosRow In ds.T_Alumnos
            names.Add(row.Nombre_del_Alumno)
        Next
        Assert.Equal({"Ana Torres", "Luis Mejia", "Sofia Lopez"}, names)

        ' Once removed, its number no longer finds anything, and the other two rows stay.
        ds.T_Alumnos.RemoveT_AlumnosRow(luis)
        Assert.Equal(2, ds.T_Alumnos.Count)
        Assert.Null(ds.T_Alumnos.FindByNo_Registro(1))
    End Sub
End Class
