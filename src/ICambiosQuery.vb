''' <summary>
''' Data-access contract for change requests that reports success as a Boolean. Pending requests are
''' read and deleted by a Long student key, with deletion also narrowed by TIPO_CAMBIO, while saving
''' takes a ready DataTable. ProcessCambioCarreraPlan moves a student between two InformacionPlan
''' values using a Short admission type. SendCorreoInformativo takes every notice field as a plain
''' String or Short.
''' </summary>
Interface ICambiosQuery
    Function GetSolicitudesCambioPendientes(ByVal claveUnica As Long) As List(Of SolicitudCambio)
    Function SaveSolicitudesCambioPendientes(dtSolicitudesMaterias As DataTable) As Boolean
    Function DeleteSolicitudesCambioPendientes(ByVal claveUnica As Long, ByVal tipoCambio As TIPO_CAMBIO) As Boolean
    Function ProcessCambioCarreraPlan(ByVal claveUnica As String,
                                      ByVal informacionPlanActual As InformacionPlan,
                                      ByVal informacionNuevoPlan As InformacionPlan,
                                     ByVal tipoIngreso As Short) As Boolean

    Function SendCorreoInformativo(
            ByVal str_clave_unica As String, ByVal nombre As String, ByVal correo As String, ByVal ciclo As String,
            ByVal periodo As String, ByVal autorizo As String, ByVal hubo_cambios As Short,
            ByVal plan As Short, ByVal planNuevo As Short, ByVal generacion As Short,
            ByVal tipoProceso As Short,
            ByVal nombreCarrera As String,
            ByVal nombreCarreraNuevo As String
    ) As Boolean
End Interface
