''' <summary>
''' Service contract over pending change requests that reports each outcome as a Response instead of
''' the Boolean the data layer returns. A request is fetched for an Alumno with a default
''' TIPO_CAMBIO. It is saved from a SolicitudCambio together with the modifying user's name, whereas
''' ICambiosQuery saves a DataTable. Requests are deleted by student key and change type.
''' NumerosDeActaValidos checks a list of MateriaKardex.
''' </summary>
Interface ICambiosService
    Function GetSolicitudCambio(alumno As Alumno, tipoCambioDefault As TIPO_CAMBIO) As SolicitudCambioResponse

    Function SaveSolicitudesCambioPendientes(
        ByVal claveUnica As Long,
        ByVal nombreUsuarioModifica As String,
        ByVal solicitudCambio As SolicitudCambio
    ) As Response

    Function DeleteSolicitudesCambioPendientes(
                             ByVal claveUnica As Long,
                             ByVal tipoCambio As TIPO_CAMBIO
                            ) As Response


    Function NumerosDeActaValidos(ByVal lMateriasKardex As List(Of MateriaKardex)) As Response


    ''' <summary>
    ''' ICambiosQuery's version takes the admission code tipoIngreso (Short) instead of TIPO_CAMBIO;
    ''' keep both in step.
    ''' </summary>
    Function ProcessCambioCarreraPlan(ByVal claveUnica As String,
                                      ByVal informacionPlanActual As InformacionPlan,
                                      ByVal informacionNuevoPlan As InformacionPlan,
                                      ByVal tipoCambio As TIPO_CAMBIO
                                     ) As Response


End Interface
