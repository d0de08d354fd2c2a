''' <summary>
''' Fills a fresh DataSet27 with one row in each of its four tables (students, book inventory, loans
''' and returns), then saves it as XML to the file path given as the first argument. It then loads
''' that file into a second, empty instance and prints selected fields of every row it finds. Only
''' what survives the save and load is printed, so the output also shows which values came back.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim ds As New DataSet27()
        ' Arguments are positional and follow the table's column order; No_Registro is not passed
        ' because the table generates it when the row is added.
        ds.T_Alumnos.AddT_AlumnosRow("2026", "Ana Perez", "RNE-001", "General", "3ro", "A", "Secretaria", "2026-03-01")
        ds.T_Inventario.AddT_InventarioRow("2026", "Matematica 3", "L. Gomez", "Santillana", "40", "Matematica", "MAT-3", "General", "3ro", "A", "Secretaria", "2026-03-01")
        ds.T_Prestamos.AddT_PrestamosRow("2026", "Ana Perez", "RNE-001", "General", "3ro", "A", "MAT-3", "Matematica 3", "L. Gomez", "Santillana", "Matematica", "Secretaria", "2026-03-02")
        ds.T_Entregas.AddT_EntregasRow("2026", "Ana Perez", "General", "3ro", "A", "RNE-001", "MAT-3", "Matematica 3", "L. Gomez", "Santillana", "Matematica", "Secretaria", "2026-11-30")
        ' WriteSchema puts the table definitions into the file, so the file carries its own column
        ' layout alongside the data.
        ds.WriteXml(args(0), XmlWriteMode.WriteSchema)

        Dim back As New DataSet27()
        ' Rows are read into the typed tables that already exist in the new instance.
        back.ReadXml(args(0))
        For Each a As DataSet27.T_AlumnosRow In back.T_Alumnos
            Console.WriteLine("Alumno {0}: {1}, RNE {2}, {3} {4} {5}", a.No_Registro, a.Nombre_del_Alumno, a.RNE_del_Alumno, a.Modalidad, a.Curso, a.Seccion)
        Next
        For Each l As DataSet27.T_InventarioRow In back.T_Inventario
            Console.WriteLine("Libro {0}: {1} ({2}) de {3}, {4}, cantidad {5}", l.No_Registro, l.Nombre_del_Libro, l.Codigo_del_Libro, l.Nombre_del_Autor, l.Editorial, l.Cantidad)
        Next
        For Each p As DataSet27.T_PrestamosRow In back.T_Prestamos
            ' No_Prestamo is the key the table generated when the loan was added, so the first
            ' loan prints 0.
            Console.WriteLine("Prestamo {0}: {1} a {2}, entregado por {3} el {4}", p.No_Prestamo, p.Codigo_del_Libro, p.Nombre_del_Alumno, p.Entregado_por, p.Fecha_de_Prestamo)
        Next
        For Each e As DataSet27.T_EntregasRow In back.T_Entregas
            Console.WriteLine("Entrega {0}: {1} de {2}, recibido por {3} el {4}", e.No_Entrega, e.Codigo_del_Libro, e.Nombre_del_Alumno, e.Recibido_por, e.Fecha_de_Entrega)
        Next
    End Sub

End Module
