''' <summary>
''' The rules and error paths the jobs rest on, through the presenter on the stand-in database.
''' None of these writes to it.
''' </summary>
Public Class ReglasTests

    ''' <summary>
    ''' Each rejected search must report its reason as the first message shown and must leave Alumno
    ''' as Nothing, whether ShowInformacionAlumno was never called or RestoreInformacionAlumno
    ''' cleared it afterwards.
    ''' </summary>
    <Fact>
    Sub AlumnoSinPlanActivoOConDosPlanesActivosNoSeCarga()
        Dim desconocido As New VistaPrueba
        desconocido.Buscar(999999)
        Assert.Equal("ALUMNO SIN PLAN ACTIVO", desconocido.Titulos.First())
        Assert.Null(desconocido.Alumno)

        Dim dosPlanes As New VistaPrueba
        dosPlanes.Buscar(100004)
        Assert.Equal("ALUMNO CON MULTIPLES PLANE ACTIVOS", dosPlanes.Titulos.First())
        Assert.Null(dosPlanes.Alumno)
    End Sub

    <Fact>
    Sub TrasUnAlumnoRechazadoElSiguienteRecibeLosCiclosActualYAnterior()
        Dim vista As New VistaPrueba
        ' The same view is reused after a rejection, so the second search must rebuild the term
        ' list instead of keeping what the failed search left.
        vista.Buscar(999999)
        vista.Buscar(100001)

        Dim primera As New VistaPrueba
        primera.Buscar(100001)
        ' A fresh view that searched only 100001 sets the expected term texts, which are compared
        ' option by option.
        Assert.Equal(primera.Ciclos.Select(Function(o) o.Texto), vista.Ciclos.Select(Function(o) o.Texto))
        ' Positions 1 and 2 are the current and previous terms that LlenarSolicitud picks, so each
        ' entry after the first must carry a text.
        Assert.All(vista.Ciclos.Skip(1), Sub(o) Assert.NotEmpty(o.Texto))
    End Sub

    <Fact>
    Sub CargarMateriasPideCadaEleccionEnOrden()
        Dim vista As New VistaPrueba
        vista.Buscar(100001)
        ' The lambda retries the load and returns the newest title, because Mensajes keeps every
        ' earlier message too.
        Dim intentar = Function()
                           vista.CargarMaterias()
                           Return vista.Titulos.Last()
                       End Function

        Assert.Equal("CICLO NO SELECCIONADO", intentar())
        ' The value -1 selects the option whose Item is -1, which the presenter reports as not
        ' chosen, so each added choice moves the refusal to the next choice: term, then plan, then
        ' teacher.
        vista.LlenarSolicitud(1, "102", -1, -1)
        Assert.Equal("PLAN DE ESTUDIOS NO SELECCIONADO", intentar())
        vista.LlenarSolicitud(1, "102", 2013, -1)
        Assert.Equal("PROFESOR NO SELECCIONADO", intentar())
        ' None of the three refusals fills the grid.
        Assert.Empty(vista.Filas)
    End Sub

    <Fact>
    Sub InscripcionEnElCicloOEnUnoPosteriorBloqueaLaCarga()
        Dim vista As New VistaPrueba
        vista.Buscar(100003)

        ' Enrolled in the current term: the current term and the previous one are both blocked.
        For Each posicionCiclo In {1, 2}
            ' Each pass picks another term on the same view and loads again, and Titulos.Last()
            ' reads only the refusal from that pass.
            vista.LlenarSolicitud(posicionCiclo, "101", 2013, 5001)
            vista.CargarMaterias()
            Assert.Equal("INSCRIPCIONES ACTIVAS", vista.Titulos.Last())
            Assert.Empty(vista.Filas)
        Next

        ' An enrolment three terms ago blocks neither.
        Dim otro As New VistaPrueba
        otro.Buscar(100001)
        otro.LlenarSolicitud(2, "102", 2013, 5002)
        otro.CargarMaterias()
        ' Empty Mensajes means the whole search and load ran without a single message, refusal or
        ' warning.
        Assert.Empty(otro.Mensajes)
        Assert.NotEmpty(otro.Filas)
    End Sub

    <Fact>
    Sub UnCoordinadorSoloVeSuCarreraYLosDemasTodasMenosLaActual()
        Dim coordinador As New VistaPrueba(grupo:="Coordinadores-Licenciatura", carreraCoordinador:="102")
        coordinador.Buscar(100001)
        ' The leading "" is the empty first option, so a coordinator gets only the career passed
        ' as carreraCoordinador.
        Assert.Equal({"", "102"}, coordinador.Carreras.Select(Function(o) o.Item.Clave))

        Dim escolar As New VistaPrueba
        escolar.Buscar(100003)
        ' With the default group, this student is offered 101 and 103 but not 102.
        Assert.Equal({"", "101", "103"}, escolar.Carreras.Select(Function(o) o.Item.Clave))
    End Sub

    <Fact>
    Sub CambioDePlanOfreceSoloPlanesMasRecientes()
        Dim vista As New VistaPrueba(TIPO_CAMBIO.plan)
        vista.Buscar(100002)
        Assert.Equal("CAMBIO DE PLAN DE ESTUDIOS", vista.Titulo)
        ' A plan change fixes the career, so its combo is disabled and only the plan list is
        ' offered.
        Assert.False(vista.Habilitado("Carreras"))
        ' After the -1 option comes only 2013, a plan newer than this student's.
        Assert.Equal({-1S, 2013S}, vista.Planes.Select(Function(o) o.Item))

        Dim enPlanReciente As New VistaPrueba(TIPO_CAMBIO.plan)
        enPlanReciente.Buscar(100001)
        ' Comparing the whole list makes this message the only one shown.
        Assert.Equal({"ALUMNO EN PLAN MAS RECIENTE"}, enPlanReciente.Titulos)
    End Sub

    <Fact>
    Sub SolicitudGuardadaConDobleRevalidacionNoSeCarga()
        Dim vista As New VistaPrueba
        vista.Buscar(100009)

        Assert.Equal({"SOLICITUD PENDIENTE", "ERROR"}, vista.Titulos)
        ' Removing vbCr makes the check work whether the presenter breaks lines with vbCrLf or
        ' vbLf.
        Dim texto = vista.Mensajes.Last().Texto.Replace(vbCr, "")
        Assert.Contains("FÍSICA I está siendo revalidada por:" & vbLf & "- CÁLCULO I" & vbLf & "- ÁLGEBRA", texto)
        Assert.Empty(vista.Filas)
    End Sub

    <Fact>
    Sub MarcarPideUnaOpcionYUnaOpcionSoloRevalidaUnaMateria()
        Dim vista As New VistaPrueba
        vista.Buscar(100001)
        vista.LlenarSolicitud(1, "102", 2013, 5002)
        vista.CargarMaterias()
        ' Fila finds the grid index of subject 1004 at opportunity 1, and -1 if there is none.
        Dim estatica = vista.Fila(1004)

        vista.SetSeleccionada(estatica, True)
        Assert.Equal({"OPCIÓN NO SELECCIONADA"}, vista.Titulos)
        ' SetSeleccionada has already written True, so False here shows that the presenter undid
        ' the mark.
        Assert.False(vista.Filas(estatica).Seleccionada)

        ' CÁLCULO I already revalidates CÁLCULO I: the choice is undone.
        vista.SetMateriaRevalidada(estatica, 1001)
        Assert.Equal("MATERIA NO VÁLIDA", vista.Titulos.Last())
        ' The new choice goes back to -1 and row 1001 keeps subject 1001, so one option
        ' revalidates only one row.
        Assert.Equal(-1, vista.Filas(estatica).MateriaRevalidacion.Clave)
        Assert.Equal(1001, vista.Filas(vista.Fila(1001)).MateriaRevalidacion.Clave)
    End Sub

    <Fact>
    Sub GuardarPreguntaSinMateriasMarcadasYAvisaRegistrosSinActa()
        ' With Respuesta set to No, every question the presenter asks is answered No.
        Dim vista As New VistaPrueba With {.Respuesta = DialogResult.No}
        vista.Buscar(100001)
        vista.LlenarSolicitud(1, "102", 2013, 5002)
        vista.CargarMaterias()

        vista.GuardarOEliminar()
        ' Saving with no marked row first asks for confirmation.
        Assert.Equal("ADVERTENCIA", vista.Preguntas.Last().Titulo)

        vista.SetSeleccionada(vista.Fila(1002), True)
        vista.GuardarOEliminar()
        Assert.Equal("REGISTROS SIN NÚMERO DE ACTA", vista.Preguntas.Last().Titulo)
        Assert.Contains("Materia: ÁLGEBRA Examen: ORDINARIO", vista.Preguntas.Last().Texto)

        ' Answered No both times: nothing is saved.
        Assert.Empty(vista.Mensajes)
        Assert.False(vista.Guardado)
        ' The database is queried directly to confirm that no pending change row exists for the
        ' student.
        Assert.Empty(VistaPrueba.Consultar("SELECT 1 FROM Cambios_Carrera_Plan_x_Procesar WHERE clave_unica = @p0", 100001))

        ' Answered Yes with nothing marked: the request goes through the save.
        vista.SetSeleccionada(vista.Fila(1002), False)
        vista.Respuesta = DialogResult.Yes
        vista.GuardarOEliminar()
        ' Titulos holds only this title, so saving after two Yes answers shows exactly one message
        ' and no earlier error.
        Assert.Equal({"REGISTRO DE REVALIDACIONES GUARDADO"}, vista.Titulos)
    End Sub

End Class
