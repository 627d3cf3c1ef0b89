''' <summary>
''' Builds the subject lists for a degree or plan change, rejects requests where one subject has two
''' different recognitions, and applies staff marking and option changes to the in-memory lists the
''' form holds.
''' </summary>
Public Class SolicitudesMateriasService
    Implements ISolicitudesMateriasService

    Private ReadOnly Property _materiasQuery As IMateriasQuery

    Public Sub New(materiasQuery As IMateriasQuery)
        _materiasQuery = materiasQuery
    End Sub

#Region "Public Methods"

    ''' <summary>
    ''' Obtiene la información de materias
    ''' </summary>
    Public Function GetInfoMaterias(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short, registroPendiente As Boolean) As InfoMateriasResponse Implements ISolicitudesMateriasService.GetInfoMaterias
        Try
            Dim response As New InfoMateriasResponse()
            Dim LSolicitudesMaterias As New List(Of SolicitudMateria)()
            Dim lMateriasOpciones As New List(Of MateriaNuevoPlan)()

            Dim mensaje As New Mensaje()

            '1. Obtener las solicitudes de cambio de plan
            If Not GetListSolicitudesMaterias(alumno, claveCarreraNueva, planNuevo, registroPendiente, LSolicitudesMaterias, mensaje) Then
                response.Mensaje = mensaje
                Return response
            End If

            '2. Obtener las materias por la cual se pueden revalidar
            If Not GetListMateriasNuevaCarreraPlan(alumno, claveCarreraNueva, planNuevo, lMateriasOpciones, mensaje) Then
                response.Mensaje = mensaje
                Return response
            End If

            '3. Hacer match con las materias del alumno y definir la opción por defecto para cada materia
            If Not registroPendiente Then
                CargarOpcionesPredeterminadas(LSolicitudesMaterias, lMateriasOpciones)
            End If

            'Formar el response para retornar al formulario
            response.LMateriasOpciones = lMateriasOpciones
            response.LSolicitudesMaterias = LSolicitudesMaterias
            response.Estado = True

            'Retornar el response
            Return response
        Catch ex As Exception
            ' Every failure is rethrown as one generic user message; the original exception is
            ' kept as InnerException.
            Throw New Exception("Ocurrió un error al obtener la información de las materias. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Genera un diccionario de [MateriaKardex] : lista de opciones de [MateriaNuevoPlan]
    ''' </summary>
    Public Function GetDictOpcionesPorMateria(LSolicitudesMaterias As List(Of SolicitudMateria), lMateriasOpciones As List(Of MateriaNuevoPlan)) As OpcionesPorMateriaResponse Implements ISolicitudesMateriasService.GetDictOpcionesPorMateria
        Try
            Dim response As New OpcionesPorMateriaResponse()

            'Validar el listado de detalles y de opciones
            If LSolicitudesMaterias.Count = 0 OrElse lMateriasOpciones.Count = 0 Then
                Return response
            End If

            'Generar un set con los claves de las materias revalidadas
            Dim setClaveMateriasRevalidadas = New HashSet(Of Integer)(LSolicitudesMaterias.Where(Function(s) s.ClaveMateriaSeleccionada <> -1).Select(Function(s) s.ClaveMateriaSeleccionada).ToList())
            'Generar el listado de opciones general para las materias del alumno
            Dim lOpcionesDisponibles = lMateriasOpciones.Where(Function(o) Not setClaveMateriasRevalidadas.Contains(o.Clave)).ToList()
            'Crear un dictionary que nos devolverá las opciones de materia para cada materia del alumno, usando su clave de kardex
            Dim dictMateriasOpciones As New Dictionary(Of Integer, List(Of MateriaNuevoPlan))()

            'Crear el diccionario de opciones
            ConstruirDiccionarioOpciones(LSolicitudesMaterias, lMateriasOpciones, lOpcionesDisponibles, dictMateriasOpciones, response)

            'Retornamos el response
            Return response
        Catch ex As Exception
            Throw New Exception("Ocurrió un error al generar el listado de opciones para las materias. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

#End Region

#Region "Privates"

    ''' <summary>
    ''' Obtener la lista de materias por la cual se debe revalidar (la lista de materia alterna para la que se tenga
    ''' relación en todos los planes del 2007).
    ''' </summary>
    Private Function GetListMateriasNuevaCarreraPlan(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short, ByRef lMateriasOpciones As List(Of MateriaNuevoPlan), ByRef mensaje As Mensaje) As Boolean
        'Obtener los datos de las materias nuevas
        lMateriasOpciones = _materiasQuery.GetListMateriasNuevaCarreraPlan(alumno, claveCarreraNueva, planNuevo)

        ' The blank entry is added only when real options exist, so a list holding only the blank
        ' entry never counts as success.
        If lMateriasOpciones.Count > 0 Then
            'Agregarle el objeto vacio para que pueda haber null
            lMateriasOpciones.Insert(0, New MateriaNuevoPlan())
            Return True
        End If

        'Decirle al usuario que no se encontraron opciones por las cuales revalidar
        mensaje = New Mensaje("No se encontraron opciones por las cuales revalidar el plan. Consulte con el administrador.", "SIN OPCIONES", MessageBoxIcon.Exclamation)
        Return False
    End Function

    ''' <summary>
    ''' Obtiene la opción por la cual revalidar la materia
    ''' </summary>
    Private Sub CargarOpcionesPredeterminadas(lMateriasSolicitud As List(Of SolicitudMateria), lMateriasOpciones As List(Of MateriaNuevoPlan))
        Try
            'Crear un diccionario de las claves originales hacia la opción de nuevo plan
            Dim dictOpciones As Dictionary(Of Integer, MateriaNuevoPlan) = lMateriasOpciones _
                .Where(Function(o) o.ClaveMateriaOriginal <> -1) _
                .GroupBy(Function(o) o.ClaveMateriaOriginal) _
                .ToDictionary(Function(g) g.Key, Function(g) g.First())

            'Por cada materia de la solicitud, revisar si se encuentra en las opciones:
            ' - Si se encuentra, asignarle dicha opción como el default
            For Each solicitudMateria In lMateriasSolicitud
                'Obtenemos la clave
                Dim claveMateria As Integer = solicitudMateria.MateriaKardex.Clave

                'Lo buscamos en el diccionario
                Dim revalidacionSugerida As MateriaNuevoPlan = Nothing
                ' Requests with no matching original key keep their current MateriaRevalidacion.
                If dictOpciones.TryGetValue(claveMateria, revalidacionSugerida) Then
                    'Asignamos la opción por defecto
                    solicitudMateria.MateriaRevalidacion = revalidacionSugerida
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Ocurrió un error al obtener las revalidaciones por defecto. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Llena el diccionario de [MateriaKardex] : lista de opciones de [MateriaNuevoPlan]
    ''' </summary>
    Private Sub ConstruirDiccionarioOpciones(LSolicitudesMaterias As List(Of SolicitudMateria),
                                         lMateriasOpciones As List(Of MateriaNuevoPlan), lOpcionesDisponibles As List(Of MateriaNuevoPlan),
                                         ByRef dictMateriasOpciones As Dictionary(Of Integer, List(Of MateriaNuevoPlan)),
                                         ByRef response As OpcionesPorMateriaResponse)

        'Por cada materia del alumno, generar las opciones con las cuales puede revalidar
        For Each solicitudMateria As SolicitudMateria In LSolicitudesMaterias
            'Obtener la lista general de opciones (en caso de que se haya seteado su "revalida_con")
            Dim opciones = New List(Of MateriaNuevoPlan)(lOpcionesDisponibles)

            'Si tiene una materia por la cual revalidar, agregarla
            Dim mensaje As New Mensaje()
            ' opciones is a fresh copy for each request, so the selection appended here appears
            ' only in this request's list. The first invalid request stops the loop, and
            ' DictMateriasOpciones is left unset.
            If Not AgregarRevalidacionSiAplica(solicitudMateria, lMateriasOpciones, opciones, mensaje) Then
                response.Estado = False
                response.Mensaje = mensaje
                Return
            End If

            'Asignamos la lista en el diccionario
            dictMateriasOpciones(solicitudMateria.Clave) = opciones
        Next

        'Validamos que sí se haya poblado el diccionario
        If dictMateriasOpciones.Count = 0 Then
            response.Mensaje = New Mensaje("No se pudo generar el listado de opciones para las materias. Favor de consultar con el administrador", "ERROR LISTADO DE OPCIONES", MessageBoxIcon.Error)
            Return
        End If

        'El estado es válido, por lo cual retornamos el response con el diccionario
        response.DictMateriasOpciones = dictMateriasOpciones
        response.Estado = True

    End Sub

    ''' <summary>
    ''' Si hay una revalidación para la solicitud, la agrega a la lista de opciones
    ''' </summary>
    Private Function AgregarRevalidacionSiAplica(solicitud As SolicitudMateria, lMateriasOpciones As List(Of MateriaNuevoPlan),
                                                 ByRef opciones As List(Of MateriaNuevoPlan), ByRef mensaje As Mensaje) As Boolean

        'Si la materia ya cuenta con su opción de revalidación, no hay cambios
        If opciones.Any(Function(o) o.Clave = solicitud.ClaveMateriaSeleccionada) Then
            Return True
        End If

        'Buscar la materia con la cual fue revalidada para ser agregada a las opciones
        Dim materiaRevalidacion As MateriaNuevoPlan = lMateriasOpciones.FirstOrDefault(Function(m) m.Clave = solicitud.ClaveMateriaSeleccionada)

        'Validar que se haya encontrado la revalidación para la materia
        If materiaRevalidacion Is Nothing Then
            mensaje = New Mensaje($"La materia {solicitud.MateriaKardex.Nombre} tiene una revalidación con {solicitud.MateriaRevalidacion.Nombre}. " &
                                  "Sin embargo, esta no es una opción válida.  Favor de consultar con el administrador", "SOLICITUD INVÁLIDA", System.Windows.Forms.MessageBoxIcon.Error)
            Return False
        End If

        'Agregar la opción de revalidación a la lista de opciones
        opciones.Add(materiaRevalidacion)
        Return True
    End Function

    ''' <summary>
    ''' Obtiene las solicitudes creadas para el cambio de carrera-plan
    ''' </summary>
    Private Function GetListSolicitudesMaterias(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short, registroPendiente As Boolean, ByRef LSolicitudesMaterias As List(Of SolicitudMateria), ByRef mensaje As Mensaje) As Boolean
        ' ByRef replaces the caller's list with the query result.
        LSolicitudesMaterias = _materiasQuery.GetListSolicitudesMaterias(alumno, claveCarreraNueva, planNuevo, registroPendiente)

        If LSolicitudesMaterias.Count > 0 Then
            Return ValidarSolicitudes(LSolicitudesMaterias, mensaje)
        End If

        ' With no rows, a pending registration is an error (its subjects should exist). A new
        ' request only means there is nothing to recognise, so it gets a warning.
        If registroPendiente Then
            mensaje = New Mensaje("No se pudieron encontrar las materias correspondientes a la solicitud. Favor de consultar con el administrador", "ERROR MATERIAS DE SOLICITUD", MessageBoxIcon.Error)
        Else
            mensaje = New Mensaje("El alumno no posee calificaciones que revalidar.", "SIN MATERIAS", MessageBoxIcon.Exclamation)
        End If

        Return False
    End Function

    ''' <summary>
    ''' Valida que no haya situaciones de doble camino que prohibe el sistema en las revalidaciones
    ''' </summary>
    Private Function ValidarSolicitudes(LSolicitudesMaterias As List(Of SolicitudMateria), ByRef mensaje As Mensaje) As Boolean
        ' Rows sharing a Clave must all have the same ClaveMateriaSeleccionada. -1 counts as a
        ' value: selections {10, 10} pass, while {10, 12} or {10, -1} fail.
        Dim DoblesRevalidaciones = LSolicitudesMaterias _
            .GroupBy(Function(s) s.Clave) _
            .Where(Function(g) g.Select(Function(s) s.ClaveMateriaSeleccionada).Distinct().Count() > 1)

        If Not DoblesRevalidaciones.Any() Then
            Return True
        End If

        Dim mensajeBuilder = New Text.StringBuilder()

        For Each gpItem In DoblesRevalidaciones
            mensajeBuilder.AppendLine($"{ vbCrLf }{ gpItem.First.MateriaKardex.Nombre } está siendo revalidada por:")
            ' Each distinct recognition is listed once per subject, even if several rows carry it.
            For Each revItem In gpItem.GroupBy(Function(s) s.MateriaRevalidacion.Clave).Select(Function(g) g.First())
                mensajeBuilder.AppendLine($"- { revItem.MateriaRevalidacion.Nombre }")
            Next
            mensajeBuilder.AppendLine()
        Next

        mensaje = New Mensaje("Las siguientes materias cuentan con 2 o más opciones de revalidación diferentes, lo cual no es válido. Favor de consultar con el administrador." &
                        vbCrLf & mensajeBuilder.ToString(), "MATERIAS CON DOBLE REVALIDACIÓN", MessageBoxIcon.Error)

        Return False
    End Function

#End Region

#Region "Response"

    ''' <summary>
    ''' Actualiza el checked de la solicitud en el listado
    ''' </summary>
    Private Function ChangeSolicitudMarcada(lSolicitudesMaterias As List(Of SolicitudMateria), materiaKardex As MateriaKardex, claveMateriaSeleccionada As Integer, seleccionada As Boolean) As Response Implements ISolicitudesMateriasService.ChangeSolicitudMarcada
        ' Private, but still callable through ISolicitudesMateriasService.
        Try
            Dim response As New Response()

            'Si se está marcándo, validar que haya una opción seleccionada
            If seleccionada AndAlso claveMateriaSeleccionada = -1 Then
                response.Mensaje = New Mensaje("Por favor seleccione una opción de revalidación antes de marcar la materia", "OPCIÓN NO SELECCIONADA", MessageBoxIcon.Exclamation)
                response.Estado = False
                Return response
            End If

            'Buscar la solicitud por marcar
            Dim solicitudMarcada = lSolicitudesMaterias.FirstOrDefault(
                Function(s) s.MateriaKardex.Clave = materiaKardex.Clave AndAlso
                s.MateriaKardex.TipoExamen.Clave = materiaKardex.TipoExamen.Clave AndAlso
                s.MateriaKardex.Oportunidad = materiaKardex.Oportunidad AndAlso
                s.MateriaKardex.Ciclo = materiaKardex.Ciclo And
                s.MateriaKardex.Periodo = materiaKardex.Periodo
            )

            If solicitudMarcada Is Nothing Then
                response.Mensaje = New Mensaje("No se pudo marcar la opción de revalidación. Inténtelo nuevamente o consulte con el administrador", "ERROR", MessageBoxIcon.Error)
                response.Estado = False
                Return response
            End If

            response.Estado = True
            solicitudMarcada.Seleccionada = seleccionada
            Return response
        Catch ex As Exception
            Throw New Exception("Ocurrió un error al marcar la opción de revalidación. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

    ''' <summary>
    ''' Actualiza la relación entre las materias
    ''' Ya una vez validada el registro completo, guarda las relaciones en la solicitud para que posteriormente se valide si 
    ''' el alumno sí podría revalidar bajo ciertas condiciones
    ''' </summary>
    Private Function ChangeMateriaRevalidacion(lSolicitudesMaterias As List(Of SolicitudMateria), lMateriasOpciones As List(Of MateriaNuevoPlan),
                                          claveMateria As Integer, claveMateriaRevalidacion As Integer) As Response Implements ISolicitudesMateriasService.ChangeMateriaRevalidacion
        Try
            Dim response As New Response()

            ' An unknown key returns Estado False without a Mensaje.
            Dim materiaRevalidacion = lMateriasOpciones.FirstOrDefault(Function(m) m.Clave = claveMateriaRevalidacion)

            If materiaRevalidacion Is Nothing Then
                response.Estado = False
                Return response
            Else
                'Validar que no sea un duplicado de la clave original de otra materia. Simplemente informar.
                If materiaRevalidacion.Clave <> -1 Then
                    ' The option may be shared by rows of the same kardex subject, but not by a
                    ' different one.
                    Dim duplicadoClaveOriginal = lSolicitudesMaterias.FirstOrDefault(Function(s) s.MateriaRevalidacion IsNot Nothing AndAlso s.MateriaRevalidacion.Clave = claveMateriaRevalidacion AndAlso s.MateriaKardex.Clave <> claveMateria)
                    If duplicadoClaveOriginal IsNot Nothing Then
                        response.Estado = False
                        response.Mensaje = New Mensaje($"Esta materia ya está revalidando a { duplicadoClaveOriginal.Nombre }.", "MATERIA NO VÁLIDA", MessageBoxIcon.Exclamation)
                        Return response
                    End If
                End If
            End If

            'Realizar el update de las relaciones
            lSolicitudesMaterias.Where(Function(s) s.MateriaKardex.Clave = claveMateria).ToList().ForEach(
                Sub(s)
                    ' Every row with this kardex clave gets the same option, so repeated attempts
                    ' of one subject never end up with different recognitions.
                    s.MateriaRevalidacion = materiaRevalidacion
                End Sub
            )

            response.Estado = True
            Return response
        Catch ex As Exception
            Throw New Exception("Ocurrió un error al seleccionar la opción de revalidación. Inténtelo nuevamente o consulte con el administrador.", ex)
        End Try
    End Function

#End Region


End Class
