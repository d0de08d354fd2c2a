''' <summary>
''' Checks the column rules of the typed tables. A field left empty reads as null, and reading it
''' through its property throws a StrongTypingException that names the column and the table. The
''' generated key cannot be set, and text fields accept up to 255 characters.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub EmptyFieldIsNullAndThrowsOnRead()
        Dim inventario = New DataSet27().T_Inventario
        Dim libro = inventario.NewT_InventarioRow()
        ' The row is added without any field being set, so Cantidad holds DBNull.
        inventario.AddT_InventarioRow(libro)
        Assert.True(libro.IsCantidadNull())
        Dim ex = Assert.Throws(Of StrongTypingException)(Function() libro.Cantidad)
        Assert.Contains("'Cantidad' in table 'T_Inventario'", ex.Message)
        libro.Cantidad = "3"
        Assert.False(libro.IsCantidadNull())
        ' SetCantidadNull puts the field back to null after a value was set.
        libro.SetCantidadNull()
        Assert.True(libro.IsCantidadNull())
    End Sub

    <Fact>
    Public Sub KeyColumnIsReadOnly()
        Dim alumno = New DataSet27().T_Alumnos.AddT_AlumnosRow("2026", "Ana", "RNE-001", "General", "3ro", "A", "Luis", "2026-03-01")
        Assert.Throws(Of ReadOnlyException)(Sub() alumno.No_Registro = 5)
    End Sub

    <Fact>
    Public Sub TextLongerThan255IsRefused()
        Dim alumno = New DataSet27().T_Alumnos.AddT_AlumnosRow("2026", "Ana", "RNE-001", "General", "3ro", "A", "Luis", "2026-03-01")
        alumno.Nombre_del_Alumno = New String("x"c, 255)
        ' The limit is exactly 255 characters: 255 is accepted, 256 throws ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() alumno.Nombre_del_Alumno = New String("x"c, 256))
    End Sub

End Class
