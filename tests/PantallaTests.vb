''' <summary>
''' The jobs of the change screen, each through SolicitudCambioPresenter as the form joins it, on the
''' seed of the stand-in database. A test that writes uses a student of its own.
''' </summary>
Public Class PantallaTests

    ''' <summary>
    ''' Searches the student, fills the request, loads the subjects, marks the first one (which has a
    ''' default revalidation) and saves.
    ''' </summary>
    Private Shared Function SolicitudGuardada(claveUnica As Long, Optional tipoCambio As TIPO_CAMBIO = TIPO_CAMBIO.carrera,
                                              Optional claveCarrera As String = "102", Optional rpe As Long = 5002,
                                              Optional grupo As String = "supervisoresescolarvisual", Optional carreraCoordinador As String = "") As VistaPrueba
        ' A fresh view per call, so the returned view holds exactly the messages and state left by
        ' this save.
        Dim vista As New VistaPrueba(tipoCambio, grupo, carreraCoordinador)
        vista.Buscar(claveUnica)
        vista.LlenarSolicitud(1, claveCarrera, 2013, rpe)
        vista.CargarMaterias()
        ' Index 0 is the first row as loaded. For the seeded students used here, that row is
        ' subject 1001, which later shows up in the saved request and in the new kardex.
        vista.SetSeleccionada(0, True)
        vista.GuardarOEliminar()
        Return vista
    End Function

    ''' <summary>
    ''' Shared setup for the tests that only read: student 100001, a change to career 102 with plan
    ''' 2013 and teacher 5002, subjects loaded, and nothing saved.
    ''' </summary>
    Private Shared Function MateriasCargadas() As VistaPrueba
        Dim vista As New VistaPrueba
        vista.Buscar(100001)
        vista.LlenarSolicitud(1, "102", 2013, 5002)
        vista.CargarMaterias()
        Return vista
    End Function

    <Fact>
    Sub BuscarAlumnoMuestraSusDatosYUnaSolicitudNueva()
        Dim vista As New VistaPrueba
        vista.Buscar(100001)

        Assert.Empty(vista.Mensajes)
        Assert.Equal("LÓPEZ PÉREZ ANA", vista.Alumno.Nombre)
        Assert.Equal("INGENIERÍA CIVIL", vista.Alumno.InformacionPlan.Carrera.Nombre)
        Assert.Equal({2013S, 2022S}, {vista.Alumno.InformacionPlan.Plan, vista.Alumno.InformacionPlan.Generacion})
        Using foto As New Bitmap(New IO.MemoryStream(vista.Alumno.Fotografia))
            Assert.True(foto.Width > 0)
        End Using
        Assert.Equal("CAMBIO DE CARRERA", vista.Titulo)
        Assert.True(vista.Habilitado("Carreras") AndAlso vista.Habilitado("CargarMaterias"))
        Assert.False(vista.Guardado)

        ' Text pasted past the digit filter (context menu, Shift+Insert) is not searched at Enter.
        Using pantalla As New FCambioCarreraPlan(VistaPrueba.Conexion, "15", TIPO_CAMBIO.carrera, "supervisoresescolarvisual", "pruebas", "")
            ' The letter O inside the key sets the pasted-text case apart from a valid clave
            ' única.
            pantalla.tbxClaveUnica.Text = "1000O1"
            ' OnKeyDown is protected, so reflection calls it to imitate Enter without showing the
            ' form.
            GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(pantalla.tbxClaveUnica, {New KeyEventArgs(Keys.Return)})
            ' No search ran, so the name label keeps its initial empty text.
            Assert.Equal("", pantalla.lbNombre.Text)
        End Using
    End Sub

    <Fact>
    Sub LlenarSolicitudOfreceCiclosCarrerasPlanesYProfesores()
        Dim vista As New VistaPrueba
        vista.Buscar(100001)
        Dim hoy = Date.Today
        ' Months 1 to 6 fall in semester 1. In month 8, for example, the expected terms are Year-2
        ' and then Year-1.
        Dim semestre = If(hoy.Month <= 6, 1, 2)

        ' The current term and the one before it, then every career but the student's own.
        Assert.Equal({"", $"{hoy.Year}-{semestre}", If(semestre = 2, $"{hoy.Year}-1", $"{hoy.Year - 1}-2")}, vista.Ciclos.Select(Function(o) o.Texto))
        Assert.Equal({"", "102", "103"}, vista.Carreras.Select(Function(o) o.Item.Clave))

        vista.LlenarSolicitud(1, "102", 2013, 5002)

        ' The first entry of each list is the "nothing chosen" option: plan -1 here, and the empty
        ' Profesor with Rpe -1 in the teachers' list.
        Assert.Equal({-1S, 2006S, 2013S}, vista.Planes.Select(Function(o) o.Item))
        Assert.Equal({-1L, 5009L, 5002L}, vista.Profesores.Select(Function(o) o.Item.Rpe))
        Assert.True(vista.Habilitado("Planes") AndAlso vista.Habilitado("Profesores"))
        Assert.Empty(vista.Mensajes)
    End Sub

    <Fact>
    Sub CargarMateriasListaElKardexConSuRevalidacionPredeterminada()
        Dim vista = MateriasCargadas()

        Assert.Empty(vista.Mensajes)
        ' 1003 appears twice because the student has two kardex records, one per attempt at the
        ' subject.
        Assert.Equal({1001, 1002, 1003, 1003, 1004, 1005}, vista.Filas.Select(Function(s) s.Clave))
        ' Only 1001 and 1002 come with a default revalidation. Every other row has -1, meaning no
        ' subject is chosen.
        Assert.Equal({1001, 1002, -1, -1, -1, -1}, vista.Filas.Select(Function(s) s.ClaveMateriaSeleccionada))
        Assert.Contains(2002, vista.Opciones(1003).Select(Function(o) o.Clave))
        Assert.True(vista.Habilitado("Materias") AndAlso vista.Habilitado("Solicitud"))
    End Sub

    <Fact>
    Sub FiltrarAprobadasYOrdenarPorUnaColumnaYAlReves()
        Dim vista = MateriasCargadas()
        Dim calificaciones = Function() vista.Filas.Select(Function(s) s.Calificacion).ToArray()

        ' Only grades of 6 or more remain, so four of the six rows are left.
        vista.Filtrar(FILTRO.aprobadas)
        Assert.Equal({"9", "8", "7", "10"}, calificaciones())

        ' The grade sorts as text.
        vista.Ordenar(ColumnasDGV.Calificacion)
        ' As text, "10" sorts before "7" because its first character, "1", comes before "7".
        Assert.Equal({"10", "7", "8", "9"}, calificaciones())
        Assert.True(vista.Orden.Ascendente)

        ' Choosing the same column again reverses the order. Here the reversed order happens to
        ' match the order the filter produced.
        vista.Ordenar(ColumnasDGV.Calificacion)
        Assert.Equal({"9", "8", "7", "10"}, calificaciones())
        Assert.False(vista.Orden.Ascendente)

        vista.Filtrar(FILTRO.todas)
        Assert.Equal(6, vista.Filas.Count)
    End Sub

    <Fact>
    Sub ElegirRevalidacionYMarcarMateria()
        Dim vista = MateriasCargadas()
        ' The value returned is used as a row index, both in Filas(fisica) and in SetSeleccionada.
        Dim fisica = vista.Fila(1003)

        vista.SetMateriaRevalidada(fisica, 2002)
        vista.SetSeleccionada(fisica, True)

        Assert.Empty(vista.Mensajes)
        Assert.True(vista.Filas(fisica).Seleccionada)
        ' Both attempts at the subject take the option, and no other subject is offered it.
        Assert.All(vista.Filas.Where(Function(s) s.Clave = 1003), Sub(s) Assert.Equal(2002, s.MateriaRevalidacion.Clave))
        ' A subject of the new plan chosen for one subject is no longer offered to any other row.
        Assert.DoesNotContain(2002, vista.Opciones(1004).Select(Function(o) o.Clave))
    End Sub

    <Fact>
    Sub GuardarDejaLaSolicitudPendienteConSuTipoYGeneracion()
        Dim vista = SolicitudGuardada(100007)

        Assert.Equal({"REGISTRO DE REVALIDACIONES GUARDADO"}, vista.Titulos)
        ' Reloaded on the pending request: Eliminar, Aplicar and Imprimir.
        Assert.True(vista.Guardado)
        Assert.True(vista.Habilitado("Aplicar") AndAlso vista.Habilitado("Imprimir"))
        ' After the reload, only the marked row, subject 1001, is part of the saved request.
        Assert.Equal({1001}, vista.Filas.Select(Function(s) s.Clave))
        Dim guardada = VistaPrueba.Consultar("SELECT DISTINCT clave_tipo_cambio, generacion FROM Cambios_Carrera_Plan_x_Procesar WHERE clave_unica = @p0", 100007)
        ' The columns come back as Short, so CObj makes the expected array an Object array that
        ' can be compared with ItemArray.
        Assert.Equal({CObj(1S), 2022S}, guardada(0).ItemArray)

        Dim otraBusqueda As New VistaPrueba
        otraBusqueda.Buscar(100007)
        Assert.Equal({"SOLICITUD PENDIENTE"}, otraBusqueda.Titulos)
        Assert.True(otraBusqueda.Guardado)
    End Sub

    <Fact>
    Sub EliminarSolicitudGuardada()
        Dim vista = SolicitudGuardada(100010)

        ' A second call on a request that is already saved takes the delete path, which first asks
        ' for confirmation.
        vista.GuardarOEliminar()

        Assert.Equal("ELIMINAR SOLICITUD", vista.Preguntas.Last().Titulo)
        Assert.Contains("SOLICITUD ELIMINADA", vista.Titulos)
        Assert.False(vista.Guardado)
        Assert.Empty(VistaPrueba.Consultar("SELECT 1 FROM Cambios_Carrera_Plan_x_Procesar WHERE clave_unica = @p0", 100010))
    End Sub

    ''' <summary>
    ''' The plan change passes no career, so the student keeps career 101, the value If supplies
    ''' below. Each kind of change writes its own admission code: 2 or 7.
    ''' </summary>
    <Theory>
    <InlineData(TIPO_CAMBIO.carrera, 100006L, "102", 5002L, 2S)>
    <InlineData(TIPO_CAMBIO.plan, 100005L, Nothing, 5001L, 7S)>
    Sub AplicarCambioPasaAlAlumnoALaNuevaCarreraYPlan(tipoCambio As TIPO_CAMBIO, claveUnica As Long, claveCarrera As String, rpe As Long, tipoIngreso As Short)
        Dim vista = SolicitudGuardada(claveUnica, tipoCambio, claveCarrera, rpe)

        vista.Aplicar()

        Assert.Contains("CAMBIO PROCESADO", vista.Titulos)
        ' Once the request is applied, neither applying again nor editing the request is allowed.
        Assert.False(vista.Habilitado("Aplicar") OrElse vista.Habilitado("Solicitud"))
        Dim otraBusqueda As New VistaPrueba(tipoCambio)
        otraBusqueda.Buscar(claveUnica)
        Assert.Equal({If(claveCarrera, "101"), "2013"}, {otraBusqueda.Alumno.InformacionPlan.Carrera.Clave, CStr(otraBusqueda.Alumno.InformacionPlan.Plan)})
        ' The admission code of the change, the revalidated subject in the new plan's kardex, and the
        ' request processed.
        Assert.Equal(tipoIngreso, VistaPrueba.Consultar("SELECT tipo_ingreso FROM AlumnosCarreras WHERE clave_unica = @p0 AND activo = 1", claveUnica)(0)(0))
        Assert.NotEmpty(VistaPrueba.Consultar("SELECT 1 FROM Kardex WHERE clave_unica = @p0 AND clave_plan_estudios = 2013 AND clave_carrera = @p1 AND clave_materia = 1001",
                                              claveUnica, If(claveCarrera, "101")))
        ' The applied request is marked as processed instead of being deleted, so no row with
        ' procesado 0 remains.
        Assert.Empty(VistaPrueba.Consultar("SELECT 1 FROM Cambios_Carrera_Plan_x_Procesar WHERE clave_unica = @p0 AND procesado = 0", claveUnica))
    End Sub

    <Fact>
    Sub ImprimirMuestraLaCartaAUnCoordinadorSinOfrecerleAplicar()
        ' The coordinator of career 102 can save and print but is not offered Aplicar.
        Dim vista = SolicitudGuardada(100008, grupo:="coordinadores-licenciatura", carreraCoordinador:="102")
        Assert.False(vista.Habilitado("Aplicar"))

        vista.Imprimir()

        ' Printing adds no message, so the only title is the one from the save.
        Assert.Equal({"REGISTRO DE REVALIDACIONES GUARDADO"}, vista.Titulos)
        Assert.Contains("Report_facultad: DE LA FACULTAD DE INGENIERÍA", vista.Reporte)
        Assert.Contains("de las carreras de INGENIERÍA CIVIL, plan 2013 y de INGENIERÍA EN COMPUTACIÓN, plan 2013, el alumno MORALES DÍAZ HUGO, con clave única 100008", vista.Reporte)
        ' The signature holds the name and position on two lines, joined with vbCrLf.
        Assert.Contains("M.C. JORGE SALAS ORTIZ" & vbCrLf & "COORDINADOR DE INGENIERÍA EN COMPUTACIÓN", vista.Reporte)
        Assert.Contains("Report_Secretario: MEDINA LARA SOFÍA", vista.Reporte)
        ' The columns follow the order of the DataField elements in the report definition: level,
        ' subject and grade of the kardex record, then subject and grade in the new plan.
        Assert.Contains("1 | CÁLCULO I | 9 | CÁLCULO I | 9", vista.Reporte)
    End Sub

End Class
