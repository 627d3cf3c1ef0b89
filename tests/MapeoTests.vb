''' <summary>
''' MiniMapper's conversions, SolicitudMateriaMappingProfile's rows and Orden's reversal.
''' </summary>
Public Class MapeoTests

    ''' <summary>
    ''' Each property names its own column, and each one tests a different conversion in MiniMapper.
    ''' Ausente has no column in the table, so the mapper skips it.
    ''' </summary>
    Public Class FilaPrueba
        <MapFromAttribute("texto")> Public Property Texto As String
        <MapFromAttribute("corto")> Public Property Corto As Short
        <MapFromAttribute("largo")> Public Property Largo As Long
        <MapFromAttribute("activo")> Public Property Activo As Boolean
        <MapFromAttribute("acta")> Public Property Acta As Nullable(Of Long)
        ''' <summary>
        ''' The initializer runs in New T, so a value of 5 after mapping proves that no column
        ''' overwrote it.
        ''' </summary>
        <MapFromAttribute("ausente")> Public Property Ausente As Integer = 5
    End Class

    <Fact>
    Sub MiniMapperConvierteCadaColumnaAlTipoDeSuPropiedad()
        Dim tabla As New DataTable
        For Each columna In {"texto", "corto", "largo", "activo", "acta"}
            ' Every column is Integer except corto, which is Decimal. This forces these
            ' conversions: Integer to String, Decimal to Short, Integer to Long, Integer to
            ' Boolean, and Integer to the underlying type of Nullable(Of Long).
            tabla.Columns.Add(columna, If(columna = "corto", GetType(Decimal), GetType(Integer)))
        Next
        ' 1 becomes True and 0 becomes False through Convert.ChangeType, and 2013D narrows to
        ' 2013S.
        tabla.Rows.Add(101, 2013D, 100001, 1, 70001)
        ' The DBNull cells are skipped, so Texto stays Nothing, Corto stays 0 and Acta stays
        ' Nothing.
        tabla.Rows.Add(DBNull.Value, DBNull.Value, 7, 0, DBNull.Value)

        Dim filas = MiniMapper.MapList(Of FilaPrueba)(tabla)

        Assert.Equal({"101", Nothing}, filas.Select(Function(f) f.Texto))
        Assert.Equal({2013S, 0S}, filas.Select(Function(f) f.Corto))
        Assert.Equal({100001L, 7L}, filas.Select(Function(f) f.Largo))
        Assert.Equal({True, False}, filas.Select(Function(f) f.Activo))
        Assert.Equal({CType(70001L, Long?), Nothing}, filas.Select(Function(f) f.Acta))
        Assert.All(filas, Sub(f) Assert.Equal(5, f.Ausente))
    End Sub

    <Fact>
    Sub SoloLaFilaConMateriaRevalidadaLlegaMarcada()
        ' Only the first DTO has ClaveRevalidada above 0, so only it goes through the
        ' three-argument SolicitudMateria constructor.
        Dim materias = SolicitudMateriaMappingProfile.MapList(New List(Of SolicitudMateriaDTO) From {
            New SolicitudMateriaDTO With {.Clave = 1003, .Nombre = "FÍSICA I", .ClaveRevalidada = 2002, .NombreRevalidada = "PROGRAMACIÓN I", .Calificacion = "7", .NumeroActa = 71003},
            New SolicitudMateriaDTO With {.Clave = 1004, .Nombre = "ESTÁTICA", .Calificacion = "5"}})

        Assert.True(materias(0).Seleccionada)
        Assert.Equal({2002, 2002}, {materias(0).MateriaRevalidacion.Clave, materias(0).ClaveMateriaSeleccionada})
        Assert.Equal(71003L, materias(0).MateriaKardex.NumeroActa)
        Assert.False(materias(1).Seleccionada)
        Assert.Equal({-1, -1}, {materias(1).MateriaRevalidacion.Clave, materias(1).ClaveMateriaSeleccionada})
        ' Calificacion "7" parses to 7, which is at least 6, so the subject is approved. "5" is
        ' below 6, so it fails.
        Assert.Equal({True, False}, materias.Select(Function(m) m.MateriaKardex.Aprobada))
    End Sub

    <Fact>
    Sub ElegirLaMismaColumnaInvierteElOrdenYOtraOrdenaAscendente()
        Dim solicitud As New SolicitudCambio With {.LSolicitudesMaterias = New List(Of SolicitudMateria) From {
            New SolicitudMateria(New MateriaKardex(1002, "B", 2)),
            New SolicitudMateria(New MateriaKardex(1001, "C", 1)),
            New SolicitudMateria(New MateriaKardex(1003, "A", 3))}}
        Dim orden As New Orden
        ' A lambda is used so that each call sorts again with the current state of orden.
        Dim claves = Function() solicitud.GetListadoSolicitudesFiltrado(orden).Select(Function(s) s.Clave).ToArray()

        ' The first choice of a column sorts by level ascending: levels 1, 2, 3 give keys 1001,
        ' 1002, 1003.
        orden.ColumnaSeleccionada = ColumnasDGV.Nivel
        Assert.Equal({1001, 1002, 1003}, claves())
        orden.ColumnaSeleccionada = ColumnasDGV.Nivel
        Assert.Equal({1003, 1002, 1001}, claves())
        ' Nombre sorts A, B, C, which gives keys 1003, 1002, 1001. Switching column restores
        ' ascending order even though Nivel had just been reversed.
        orden.ColumnaSeleccionada = ColumnasDGV.Nombre
        Assert.Equal({1003, 1002, 1001}, claves())
        Assert.True(orden.Ascendente)
    End Sub

End Class
