''' <summary>
''' Runs a student's career or plan change. A request is either resumed from the single pending one
''' or created fresh, and then checked for plan eligibility. Saving deletes the stored subject rows
''' for that change type and rewrites them from the marked subjects in one table. Processing applies
''' the change with a numeric ingress code. Results travel back as Response or
''' SolicitudCambioResponse objects whose Mensaje feeds a message box, and unexpected exceptions are
''' rewrapped with a user-facing text. One DataTable is kept on the instance and reused by every
''' save, so concurrent saves on one instance would share and clear the same rows.
''' </summary>
Class CambiosService
    Implements ICambiosService

    ''' <summary>
    ''' Injected collaborators held as ReadOnly auto-properties, so they can only be assigned in the
    ''' constructor.
    ''' </summary>
    Private ReadOnly Property _cambiosQuery As ICambiosQuery
    Private ReadOnly Property _solicitudesMateriasService As ISolicitudesMateriasService
    Private ReadOnly Property _carreraPlanQuery As ICarreraPlanQuery

    ''' <summary>
    ''' Parameter table for the save call; CreateTablaSolicitudesMateria builds it on first use and
    ''' only clears its rows on later saves.
    ''' </summary>
    Private _dtSolicitudesMaterias As DataTable

    Sub New(cambiosQuery As ICambiosQuery,
            carreraPlanQuery As ICarreraPlanQuery,
            materiasService As ISolicitudesMateriasService)

        _cambiosQuery = cambiosQuery
        _solicitudesMateriasService = materiasService
        _carreraPlanQuery = carreraPlanQuery

    End Sub

    ''' <summary>
    ''' Returns the request to show, a message and a flag telling the caller whether it may
    ''' continue. The plan check runs only when a request was found or created, and it uses that
    ''' request's type rather than the default, so a pending carrera request skips it even when the
    ''' default is plan. When no branch sets a message, the response carries the empty Mensaje
    ''' created here.
    ''' </summary>
    Public Function GetSolicitudCambio(alumno As Alumno, tipoCambioDefault As Enumeradores.TIPO_CAMBIO) As SolicitudCambioResponse Implements ICambiosService.GetSolicitudCambio
        Try
            Dim solicitudCambio As New SolicitudCambio
            Dim mensaje As New Mensaje
            Dim canContinue As Boolean = GenerateSolicitudCambio(alumno, tipoCambioDefault, mensaje, solicitudCambio)

            If (canContinue) Then
                canContinue = ValidatePlanAlumno(alumno, solicitudCambio.TipoCambio, mensaje)
            End If

            Return New SolicitudCambioResponse(solicitudCambio, mensaje, canContinue)
        Catch ex As Exception
            ' Any failure, including one from the data layer, is rethrown with a generic message
            ' and the original exception as inner exception.
            Throw New Exception("Ocurrió al cargar la solicitud de cambio del alumno. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Decides by the number of pending requests. With none, it builds a fresh request of the
    ''' default type and returns True, leaving the message untouched. With more than one, it blocks
    ''' with a warning. With exactly one, the request is accepted only if its type is carrera or
    ''' plan, and it replaces the default. Results reach the caller through the ByRef parameters.
    ''' </summary>
    Private Function GenerateSolicitudCambio(alumno As Alumno, tipoCambioDefault As Enumeradores.TIPO_CAMBIO, ByRef mensaje As Mensaje, ByRef solicitudCambio As SolicitudCambio) As Boolean

        Dim lSolicitudesPendientes As List(Of SolicitudCambio) = _cambiosQuery.GetSolicitudesCambioPendientes(alumno.ClaveUnica)

        If (lSolicitudesPendientes Is Nothing OrElse lSolicitudesPendientes.Count = 0) Then
            solicitudCambio = CreateNuevaSolicitud(alumno, tipoCambioDefault)
            Return True
        ElseIf (lSolicitudesPendientes.Count > 1) Then
            ' Example: three pending rows produce "El alumno cuenta con 3 solicitudes de cambio en
            ' proceso." and False, while solicitudCambio stays the caller's empty instance.
            mensaje = New Mensaje(String.Format("El alumno cuenta con {0} solicitudes de cambio en proceso. ", lSolicitudesPendientes.Count) &
                                  "Favor de consultar con el administrador.",
                                  "SOLICITUDES DE CAMBIO MULTIPLES", MessageBoxIcon.Exclamation)
            Return False
        Else
            Dim tempSolicitudCambio As SolicitudCambio = lSolicitudesPendientes(0)
            ' A single pending request of any other type is refused, and the caller keeps its
            ' empty request.
            If (Not {enumeradores.TIPO_CAMBIO.carrera, enumeradores.TIPO_CAMBIO.plan}.Contains(tempSolicitudCambio.TipoCambio)) Then
                mensaje = New Mensaje("El alumno cuenta con una solicitud de cambio con un tipo de cambio no válido. Favor de consultar con el administrador.", "SOLICITUD DE CAMBIO INVÁLIDA", MessageBoxIcon.Exclamation)
                Return False
            End If

            solicitudCambio = tempSolicitudCambio
            ' The True result still carries a warning so the user sees that a pending change is
            ' being resumed; {0} prints the enum value's name.
            mensaje = New Mensaje(String.Format("Tiene un proceso pendiente de cambio de {0}.", solicitudCambio.TipoCambio), "SOLICITUD PENDIENTE", MessageBoxIcon.Exclamation)
            Return True
        End If
    End Function

    ''' <summary>
    ''' The new request always copies the student's generation; a plan change also copies the
    ''' current career, while a carrera change leaves the career as the SolicitudCambio constructor
    ''' set it.
    ''' </summary>
    Private Function CreateNuevaSolicitud(alumno As Alumno, tipoCambioDefault As Enumeradores.TIPO_CAMBIO) As SolicitudCambio

        Dim solicitudCambio As New SolicitudCambio(tipoCambioDefault)

        solicitudCambio.InformacionPlan.Generacion = alumno.InformacionPlan.Generacion
        If (tipoCambioDefault = enumeradores.TIPO_CAMBIO.plan) Then
            solicitudCambio.InformacionPlan.Carrera = alumno.InformacionPlan.Carrera
        End If

        Return solicitudCambio
    End Function


    ''' <summary>
    ''' Only plan changes are checked: a student whose plan is at or above the highest plan listed
    ''' for the career cannot switch. Example: with plans {2005, 2012}, current plan 2012 gives
    ''' False with a warning, and 2005 passes. An empty plan list makes Max throw, and
    ''' GetSolicitudCambio reports that through its wrapped exception.
    ''' </summary>
    Private Function ValidatePlanAlumno(alumno As Alumno, tipoCambio As Enumeradores.TIPO_CAMBIO, ByRef mensaje As Mensaje) As Boolean

        If (Not tipoCambio = enumeradores.TIPO_CAMBIO.plan) Then
            Return True
        End If

        Dim lPlanesEstudios As List(Of Short) = _carreraPlanQuery.GetPlanesEstudios(alumno.InformacionPlan.Carrera.Clave)
        If (alumno.InformacionPlan.Plan >= lPlanesEstudios.Max) Then
            mensaje = New Mensaje(String.Format("El alumno esta en el plan más reciente de su carrera, por lo que no es posible realizar un cambio de {0}.", tipoCambio),
                                  "ALUMNO EN PLAN MAS RECIENTE", MessageBoxIcon.Exclamation)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Replaces rather than appends the stored rows for this student and change type. Existing rows
    ''' are deleted first, then one row per marked subject is sent in a single repository call. If
    ''' the delete fails, nothing is written. An empty marked list still deletes, then saves an
    ''' empty table.
    ''' </summary>
    Public Function SaveSolicitudesCambioPendientes(claveUnica As Long, nombreUsuarioModifica As String, solicitudCambio As SolicitudCambio) As Response Implements ICambiosService.SaveSolicitudesCambioPendientes

        Try
            Dim response As New Response

            'Eliminamos los registros previamente guardados
            Dim responseDelete As Response = DeleteSolicitudesCambioPendientes(claveUnica, solicitudCambio.TipoCambio)
            ' The delete's own success message is discarded; only its failure is turned into a
            ' save error.
            If (Not responseDelete.Estado) Then
                response.Estado = False
                response.Mensaje = New Mensaje("No se pudo guardar la solicitud de cambio. Inténtelo nuevamente o consulte con el administrador.",
                                               "ERROR", MessageBoxIcon.Error)
                Return response
            End If

            'Tabla que permite obtener los parametros de las materias
            'para que al momento de fijar la calificacion permita anotar aspectos importantes
            'que no son tomados en cuenta en *_Carreras.FijaCalififaciones();
            CreateTablaSolicitudesMateria()

            'Agregamos los registros actualizados
            For Each materiaMarcada In solicitudCambio.LSolicitudesMateriasMarcadas

                ' Each marked subject pairs the kardex record being carried over with the subject
                ' whose key is written to clave_materia_revalidada.
                AddRowInDtSolicitudesMaterias(claveUnica, solicitudCambio.TipoCambio,
                                              solicitudCambio.RpeAutoriza, nombreUsuarioModifica,
                                              solicitudCambio.InformacionPlan,
                                              materiaMarcada.MateriaKardex,
                                              materiaMarcada.MateriaRevalidacion)

            Next

            ' The whole table goes to the repository in one call, and its Boolean is the only
            ' success signal.
            Dim isSaved As Boolean = _cambiosQuery.SaveSolicitudesCambioPendientes(_dtSolicitudesMaterias)

            If (isSaved) Then
                response.Estado = True
                response.Mensaje = New Mensaje("La solicitud de cambio se ha guardado correctamente. Para completar el cambio haga clic en 'Procesar'",
                                               "REGISTRO DE REVALIDACIONES GUARDADO", MessageBoxIcon.Information)
            Else
                response.Estado = False
                response.Mensaje = New Mensaje("No se pudo guardar la solicitud de cambio. Inténtelo nuevamente o consulte con el administrador.",
                                               "ERROR", MessageBoxIcon.Error)
            End If

            Return response

        Catch ex As Exception
            Throw New Exception("Ocurrió un error al intentar guardar la solicitud de cambio. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Defines the column schema once, and later calls only clear the rows. Column order matters
    ''' because AddRowInDtSolicitudesMaterias passes values by position, so any column added,
    ''' removed or moved here must be matched there.
    ''' </summary>
    Private Sub CreateTablaSolicitudesMateria()

        If (_dtSolicitudesMaterias IsNot Nothing) Then
            _dtSolicitudesMaterias.Rows.Clear()
            Return
        End If

        _dtSolicitudesMaterias = New DataTable
        With _dtSolicitudesMaterias.Columns
            .Add("clave_unica", GetType(Long))
            .Add("clave_materia", GetType(Long))
            .Add("clave_ciclo_escolar", GetType(String))
            .Add("periodo", GetType(String))
            .Add("clave_materia_revalidada", GetType(Long))
            .Add("calificacion", GetType(String))
            .Add("clave_tipo_cambio", GetType(Long))
            .Add("clave_plan_estudios_nuevo", GetType(Long))
            .Add("clave_carrera_nueva", GetType(String))
            .Add("procesado", GetType(Long))
            .Add("generacion", GetType(Long))
            .Add("rpe_profesor_autoriza", GetType(Long))
            .Add("nivel", GetType(Long))
            .Add("calificacion_original", GetType(String))
            .Add("fecha_proceso", GetType(Date))
            .Add("fecha_acta", GetType(Date))
            .Add("fecha_entrega_calificaciones", GetType(Date))
            .Add("rpe_autoriza", GetType(Long))
            .Add("clave_tipo_examen", GetType(Long))
            .Add("numero_oportunidad", GetType(Long))
            .Add("clave_grupo", GetType(String))
            .Add("rpe_profesor", GetType(Long))
            .Add("numero_acta", GetType(String))
            .Add("estado_materia", GetType(String))
            .Add("numero_asistencias", GetType(Long))
            .Add("modifico", GetType(String))
            .Add("id_tipo_modalidad", GetType(Long))
            .Add("mesregularizacion", GetType(Long))
            .Add("id_modalidad_sd", GetType(Long))
            .Add("clave_tipo_autorizacion", GetType(Long))
            .Add("tipo_registro_kardex", GetType(Long))
        End With

    End Sub

    ''' <summary>
    ''' Values are added by position in the column order of CreateTablaSolicitudesMateria, so each
    ''' argument must convert to its column's type; the trailing comments name the columns.
    ''' procesado always starts at 0 and fecha_proceso is today's date. Calificacion fills both
    ''' calificacion and calificacion_original, and RpeProfesor fills both professor columns. Plan,
    ''' career and generation come from the request's target plan. A missing act number is written
    ''' as GetValueOrDefault's default, not DBNull.
    ''' </summary>
    Private Sub AddRowInDtSolicitudesMaterias(claveUnica As Long,
                                              tipoCambio As Enumeradores.TIPO_CAMBIO,
                                              rpeAutoriza As Long,
                                              nombreUsuarioModifica As String,
                                              informacionPlan As InformacionPlan,
                                              materiaKardex As MateriaKardex,
                                              materiaRevalidacion As Materia)

        _dtSolicitudesMaterias.Rows.Add(claveUnica,                                                                                     'clave_unica
                                        materiaKardex.Clave,                                                                            'clave_materia
                                        materiaKardex.Ciclo,                                                                            'clave_ciclo_escolar
                                        materiaKardex.Periodo,                                                                          'periodo
                                        materiaRevalidacion.Clave,                                                                      'clave_materia_revalidada
                                        materiaKardex.Calificacion,                                                                     'calificacion
                                        tipoCambio,                                                                                     'clave_tipo_cambio
                                        informacionPlan.Plan,                                                                           'clave_plan_estudios_nuevo
                                        informacionPlan.Carrera.Clave,                                                                  'clave_carrera_nueva
                                        0,                                                                                              'procesado
                                        informacionPlan.Generacion,                                                                     'generacion
                                        materiaKardex.RpeProfesor,                                                                      'rpe_profesor_autoriza
                                        materiaKardex.Nivel,                                                                            'nivel
                                        materiaKardex.Calificacion,                                                                     'calificacion_original
                                        DateTime.Today,                                                                                 'fecha_proceso
                                        materiaKardex.FechaActa,                                                                        'fecha_acta
                                        materiaKardex.FechaEntregaCalificaciones,                                                       'fecha_entrega_calificaciones
                                        rpeAutoriza,                                                                                    'rpe_autoriza
                                        materiaKardex.TipoExamen.Clave,                                                                 'clave_tipo_examen
                                        materiaKardex.Oportunidad,                                                                      'numero_oportunidad
                                        materiaKardex.Grupo,                                                                            'clave_grupo
                                        materiaKardex.RpeProfesor,                                                                      'rpe_profesor
                                        materiaKardex.NumeroActa.GetValueOrDefault(),                                                   'numero_acta
                                        materiaKardex.EstadoMateria,                                                                    'estado_materia
                                        materiaKardex.NumeroAsistencias,                                                                'numero_asistencias
                                        nombreUsuarioModifica,                                                                          'modifico
                                        materiaKardex.IdTipoModalidad,                                                                  'id_tipo_modalidad
                                        materiaKardex.Mesregularizacion,                                                                'mesregularizacion
                                        materiaKardex.IdModalidadSd,                                                                    'id_modalidad_sd
                                        materiaKardex.ClaveTipoAutorizacion,                                                            'clave_tipo_autorizacion
                                        materiaKardex.TipoRegistroKardex                                                                'tipo_registro_kardex
                                        )
    End Sub

    ''' <summary>
    ''' Also called first by SaveSolicitudesCambioPendientes. A False from the query becomes Estado
    ''' False with an error message naming the change type, while an exception is rewrapped with
    ''' that same text.
    ''' </summary>
    Public Function DeleteSolicitudesCambioPendientes(claveUnica As Long, tipoCambio As Enumeradores.TIPO_CAMBIO) As Response Implements ICambiosService.DeleteSolicitudesCambioPendientes
        Try
            Dim response As New Response

            Dim isDeleted As Boolean = _cambiosQuery.DeleteSolicitudesCambioPendientes(claveUnica, tipoCambio)

            If (Not isDeleted) Then
                response.Estado = False
                response.Mensaje = New Mensaje(String.Format("No se pudo eliminar la solicitud de cambio de {0}." &
                                                             " Inténtelo nuevamente o consulte con el administrador", tipoCambio),
                                               "ERROR", MessageBoxIcon.Error)
            Else
                response.Estado = True
                response.Mensaje = New Mensaje("La solicitud de cambio se ha eliminado correctamente.",
                                               "SOLICITUD ELIMINADA", MessageBoxIcon.Information)
            End If

            Return response

        Catch ex As Exception
            Throw New Exception(String.Format("Ocurrió un error al intentar eliminar la solicitud de cambio de {0}." &
                                              " Inténtelo nuevamente o consulte con el administrador", tipoCambio), ex)
        End Try
    End Function

    ''' <summary>
    ''' Lists every kardex record without an act number, one line each with subject, exam type,
    ''' cycle and period, and asks the user whether to proceed. Estado False here means confirmation
    ''' is needed, not a hard error. An empty list passes with Estado True and an empty message.
    ''' </summary>
    Public Function NumerosDeActaValidos(lMateriasKardex As List(Of MateriaKardex)) As Response Implements ICambiosService.NumerosDeActaValidos
        Try
            Dim response As New Response

            Dim materiasSinActa As List(Of String) = (From mk As MateriaKardex In lMateriasKardex
                                                     Where Not mk.NumeroActa.HasValue
                                                     Select String.Format("Materia: {0} Examen: {1} Ciclo escolar:{2} {3}",
                                                                          mk.Nombre, mk.TipoExamen.Nombre, mk.Ciclo, mk.Periodo)).ToList

            If (materiasSinActa.Count > 0) Then
                ' Example: one record without an act gives the header line, then "Materia: X
                ' Examen: Y Ciclo escolar:Z P", then the closing question, all joined by newlines.
                response.Mensaje = New Mensaje("Los siguientes registros no cuentan con número de acta:" & vbNewLine &
                                               String.Join(vbNewLine, materiasSinActa.ToArray) & vbNewLine &
                                               "¿Desea continuar de todos modos?",
                                               "REGISTROS SIN NÚMERO DE ACTA", MessageBoxIcon.Question)
                response.Estado = False

                Return response
            End If

            response.Estado = True

            Return response

        Catch ex As Exception
            Throw New Exception("Ocurrió rror al validar los números de acta. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Converts the change type to the ingress code first, so an unsupported type fails before any
    ''' data call. The query's Boolean becomes Estado, and a failure is shown with the Asterisk icon
    ''' rather than the error icon.
    ''' </summary>
    Public Function ProcessCambioCarreraPlan(claveUnica As String, informacionPlanActual As InformacionPlan, informacionNuevoPlan As InformacionPlan, tipoCambio As enumeradores.TIPO_CAMBIO) As Response Implements ICambiosService.ProcessCambioCarreraPlan
        Try

            ' The ArgumentOutOfRangeException from ObtenerTipoIngreso is caught below and
            ' rewrapped with the generic processing message.
            Dim tipoIngreso As Short = ObtenerTipoIngreso(tipoCambio)

            Dim response As New Response()

            response.Estado = _cambiosQuery.ProcessCambioCarreraPlan(claveUnica, informacionPlanActual,
                                                                     informacionNuevoPlan, tipoIngreso)

            If (response.Estado) Then
                response.Mensaje = New Mensaje(String.Format("El cambio de {0} se ha realizado correctamente.", tipoCambio),
                                               "CAMBIO PROCESADO", MessageBoxIcon.Information)
            Else
                response.Mensaje = New Mensaje("No fue posible procesar la solicitud de cambio. Inténtelo nuevamente o consulte con el administrador.",
                                               "CAMBIO NO PROCESADO", MessageBoxIcon.Asterisk)

            End If

            Return response

        Catch ex As Exception
            Throw New Exception("Ocurrió un error al intentar procesar la solicitud de cambio. Inténtelo nuevamente o consulte con el administrador", ex)
        End Try
    End Function

    ''' <summary>
    ''' Maps carrera to 2 and plan to 7, the tipoIngreso values passed to the repository; any other
    ''' change type throws.
    ''' </summary>
    Private Function ObtenerTipoIngreso(tipoCambio As enumeradores.TIPO_CAMBIO) As Short
        Select Case tipoCambio
            Case enumeradores.TIPO_CAMBIO.carrera
                Return 2
            Case enumeradores.TIPO_CAMBIO.plan
                Return 7
            Case Else
                Throw New ArgumentOutOfRangeException("tipoCambio", "Tipo de cambio no válido.")
        End Select
    End Function
End Class
