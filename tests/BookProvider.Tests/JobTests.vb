''' <summary>
''' Tests a typed DataSet27 and its four tables. Filled builds one known row per table from the
''' shared Prestamo and Entrega arrays, so field order can be checked by position. AssertFilled
''' reads one field from each table by key 0 and is reused after every XML, XmlSerializer, binary
''' and Copy round trip. Other tests cover generated keys, Find and Remove, the order in which row
''' events fire, schema generation, and the difference between Clone and Copy.
''' </summary>
Public Class JobTests

    ''' <summary>
    ''' Elements are in the same order as the AddT_PrestamosRow parameters;
    ''' LoanKeepsEachValueInItsField compares them position by position, so two swapped parameters
    ''' show up as a mismatch.
    ''' </summary>
    Private Shared ReadOnly Prestamo() As String = {"2026", "Ana Perez", "RNE-001", "General", "3ro", "A", "MAT-3", "Matematica 3", "L. Gomez", "Santillana", "Matematica", "Luis", "2026-03-02"}
    ''' <summary>
    ''' Entrega puts RNE after Seccion, unlike Prestamo, because AddT_EntregasRow takes its
    ''' parameters in that order.
    ''' </summary>
    Private Shared ReadOnly Entrega() As String = {"2026", "Ana Perez", "General", "3ro", "A", "RNE-001", "MAT-3", "Matematica 3", "L. Gomez", "Santillana", "Matematica", "Marta", "2026-11-30"}

    Private Shared Function Filled() As DataSet27
        Dim ds As New DataSet27()
        ds.T_Alumnos.AddT_AlumnosRow("2026", "Ana Perez", "RNE-001", "General", "3ro", "A", "Luis", "2026-03-01")
        ds.T_Inventario.AddT_InventarioRow("2026", "Matematica 3", "L. Gomez", "Santillana", "40", "Matematica", "MAT-3", "General", "3ro", "A", "Luis", "2026-03-01")
        ds.T_Prestamos.AddT_PrestamosRow(Prestamo(0), Prestamo(1), Prestamo(2), Prestamo(3), Prestamo(4), Prestamo(5), Prestamo(6), Prestamo(7), Prestamo(8), Prestamo(9), Prestamo(10), Prestamo(11), Prestamo(12))
        ds.T_Entregas.AddT_EntregasRow(Entrega(0), Entrega(1), Entrega(2), Entrega(3), Entrega(4), Entrega(5), Entrega(6), Entrega(7), Entrega(8), Entrega(9), Entrega(10), Entrega(11), Entrega(12))
        Return ds
    End Function

    ''' <summary>
    ''' Key 0 is the key of the first row added to each table; if Find returns Nothing, the property
    ''' read throws instead of failing an assertion.
    ''' </summary>
    Private Shared Sub AssertFilled(ByVal ds As DataSet27)
        Assert.Equal("Ana Perez", ds.T_Alumnos.FindByNo_Registro(0).Nombre_del_Alumno)
        Assert.Equal("40", ds.T_Inventario.FindByNo_Registro(0).Cantidad)
        Assert.Equal("Luis", ds.T_Prestamos.FindByNo_Prestamo(0).Entregado_por)
        Assert.Equal("Marta", ds.T_Entregas.FindByNo_Entrega(0).Recibido_por)
    End Sub

    <Fact>
    Public Sub StudentsAreNumberedFoundAndRemoved()
        Dim alumnos = New DataSet27().T_Alumnos
        For Each nombre In {"Ana", "Beto", "Carla"}
            alumnos.AddT_AlumnosRow("2026", nombre, "RNE-" & nombre, "General", "3ro", "A", "Luis", "2026-03-01")
        Next
        ' Keys begin at 0 and go up by 1 in the order rows are added.
        Assert.Equal({0, 1, 2}, From r As DataSet27.T_AlumnosRow In alumnos Select r.No_Registro)
        Dim beto = alumnos.FindByNo_Registro(1)
        Assert.Equal({"Beto", "RNE-Beto", "3ro"}, {beto.Nombre_del_Alumno, beto.RNE_del_Alumno, beto.Curso})
        alumnos.RemoveT_AlumnosRow(beto)
        ' Once a row is removed, its key finds nothing; removal leaves the keys of the other rows
        ' unchanged.
        Assert.Null(alumnos.FindByNo_Registro(1))
    End Sub

    <Fact>
    Public Sub InventoryRowIsAddedFoundAndChanged()
        Dim inventario = New DataSet27().T_Inventario
        Dim libro = inventario.NewT_InventarioRow()
        libro.Nombre_del_Libro = "Historia 2"
        libro.Cantidad = "12"
        inventario.AddT_InventarioRow(libro)
        Dim found = inventario.FindByNo_Registro(libro.No_Registro)
        ' Find returns the stored row object itself, so the change on the next line is visible
        ' through any later lookup.
        Assert.Same(libro, found)
        found.Cantidad = "11"
        Assert.Equal("11", inventario.FindByNo_Registro(libro.No_Registro).Cantidad)
    End Sub

    <Fact>
    Public Sub LoanKeepsEachValueInItsField()
        Dim p = Filled().T_Prestamos.FindByNo_Prestamo(0)
        Assert.Equal(Prestamo, {p.Anio_Electivo, p.Nombre_del_Alumno, p.RNE_del_Alumno, p.Modalidad, p.Curso, p.Seccion, p.Codigo_del_Libro, p.Nombre_del_Libro, p.Nombre_del_Autor, p.Editorial, p.Materia, p.Entregado_por, p.Fecha_de_Prestamo})
    End Sub

    <Fact>
    Public Sub ReturnKeepsEachValueInItsField()
        Dim e = Filled().T_Entregas.FindByNo_Entrega(0)
        Assert.Equal(Entrega, {e.Anio_Electivo, e.Nombre_del_Alumno, e.Modalidad, e.Curso, e.Seccion, e.RNE_del_Alumno, e.Codigo_del_Libro, e.Nombre_del_Libro, e.Nombre_del_Autor, e.Editorial, e.Materia, e.Recibido_por, e.Fecha_de_Entrega})
    End Sub

    <Fact>
    Public Sub LoanChangesAreNotified()
        Dim prestamos = New DataSet27().T_Prestamos
        Dim log As New List(Of String)
        Dim rows As New List(Of DataSet27.T_PrestamosRow)
        ' The factory captures kind, so one lambda body serves all four events; each call records
        ' the action and the row it was given.
        Dim record = Function(kind As String) New DataSet27.T_PrestamosRowChangeEventHandler(
            Sub(sender, e)
                log.Add(kind & " " & e.Action.ToString())
                rows.Add(e.Row)
            End Sub)
        AddHandler prestamos.T_PrestamosRowChanging, record("Changing")
        AddHandler prestamos.T_PrestamosRowChanged, record("Changed")
        AddHandler prestamos.T_PrestamosRowDeleting, record("Deleting")
        AddHandler prestamos.T_PrestamosRowDeleted, record("Deleted")
        Dim p = prestamos.AddT_PrestamosRow(Prestamo(0), Prestamo(1), Prestamo(2), Prestamo(3), Prestamo(4), Prestamo(5), Prestamo(6), Prestamo(7), Prestamo(8), Prestamo(9), Prestamo(10), Prestamo(11), Prestamo(12))
        ' Changing a field on an already added row raises the Change pair of events; Delete then
        ' raises Deleting and Deleted.
        p.Fecha_de_Prestamo = "2026-03-03"
        p.Delete()
        ' For each action, the Changing or Deleting event comes before the matching Changed or
        ' Deleted event, and every event reports the same row instance.
        Assert.Equal({"Changing Add", "Changed Add", "Changing Change", "Changed Change", "Deleting Delete", "Deleted Delete"}, log)
        Assert.All(rows, Sub(r) Assert.Same(p, r))
    End Sub

    <Fact>
    Public Sub XmlFileAndXmlSerializerRoundTrip()
        Dim ms As New MemoryStream()
        Filled().WriteXml(ms, XmlWriteMode.WriteSchema)
        ' The stream must be rewound, or ReadXml would start reading at the end of the written
        ' data.
        ms.Position = 0
        Dim back As New DataSet27()
        back.ReadXml(ms)
        AssertFilled(back)

        Dim serializer As New XmlSerializer(GetType(DataSet27))
        Dim text As New StringWriter()
        ' This path goes through XmlSerializer text instead of WriteXml and ReadXml, and must give
        ' back the same data.
        serializer.Serialize(text, Filled())
        AssertFilled(CType(serializer.Deserialize(New StringReader(text.ToString())), DataSet27))

        Dim schemas As New XmlSchemaSet()
        Dim type = DataSet27.T_EntregasDataTable.GetTypedTableSchema(schemas)
        ' The returned complex type has a tableTypeName attribute whose fixed value is the table
        ' class name.
        Assert.Equal("T_EntregasDataTable", type.Attributes.OfType(Of XmlSchemaAttribute)().Single(Function(a) a.Name = "tableTypeName").FixedValue)
        DataSet27.T_EntregasDataTable.GetTypedTableSchema(schemas)
        ' A second call with the same set adds no extra schema, so the count stays at 1.
        Assert.Equal(1, schemas.Count)
    End Sub

    <Theory>
    <InlineData(SchemaSerializationMode.IncludeSchema)>
    <InlineData(SchemaSerializationMode.ExcludeSchema)>
    Public Sub BinaryFormatterRoundTrip(ByVal mode As SchemaSerializationMode)
        Dim ds = Filled()
        ' Both modes must bring back the same data when deserialized.
        ds.SchemaSerializationMode = mode
        Dim formatter As New BinaryFormatter()
        Dim ms As New MemoryStream()
        formatter.Serialize(ms, ds)
        ms.Position = 0
        AssertFilled(CType(formatter.Deserialize(ms), DataSet27))
    End Sub

    <Fact>
    Public Sub CloneIsEmptyCopyKeepsRowsAndTableCloneIsTyped()
        Dim ds = Filled()
        Dim cln = Assert.IsType(Of DataSet27)(ds.Clone())
        ' Clone copies the structure only, so all four tables are empty; Copy on the next line
        ' keeps the rows.
        Assert.Equal({0, 0, 0, 0}, {cln.T_Alumnos.Count, cln.T_Inventario.Count, cln.T_Prestamos.Count, cln.T_Entregas.Count})
        AssertFilled(Assert.IsType(Of DataSet27)(ds.Copy()))
        ' Cloning one table gives a typed table that still accepts the typed add method.
        Dim alumnos = Assert.IsType(Of DataSet27.T_AlumnosDataTable)(ds.T_Alumnos.Clone())
        alumnos.AddT_AlumnosRow("2026", "Beto", "RNE-002", "General", "3ro", "B", "Luis", "2026-03-01")
        Assert.Equal("Beto", alumnos(0).Nombre_del_Alumno)
    End Sub

End Class
