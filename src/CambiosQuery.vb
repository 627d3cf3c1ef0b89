''' <summary>
''' Wraps CambiosRepository for change-request data. Pending requests come back as a DataTable and
''' are mapped through MiniMapper and SolicitudCambioMappingProfile into SolicitudCambio objects.
''' The save call passes its Boolean straight through. The delete, process and mail calls turn their
''' result tables into a Boolean by inspecting the first cell of the first row. Each method is a
''' single repository call, and the injected repository is the only state shared between them.
''' </summary>
Class CambiosQuery
    Implements ICambiosQuery

    Private ReadOnly _repository As CambiosRepository

    Friend Sub New(repository As CambiosRepository)
        _repository = repository
    End Sub

    Friend Function GetSolicitudesCambioPendientes(claveUnica As Long) As List(Of SolicitudCambio) Implements ICambiosQuery.GetSolicitudesCambioPendientes

        Dim dtSolicitudesCambio As DataTable = _repository.GetSolicitudesCambioPendientes(claveUnica)

        ' A null or empty table yields an empty list rather than Nothing, so callers can test
        ' Count without a null check.
        If (dtSolicitudesCambio Is Nothing OrElse dtSolicitudesCambio.Rows.Count = 0) Then
            Return New List(Of SolicitudCambio)
        End If

        Dim lDtoSolicitudesCambio As List(Of SolicitudCambioDTO) = MiniMapper.MapList(Of SolicitudCambioDTO)(dtSolicitudesCambio)

        Return SolicitudCambioMappingProfile.MapList(lDtoSolicitudesCambio)

    End Function

    Friend Function SaveSolicitudesCambioPendientes(dtSolicitudesMaterias As DataTable) As Boolean Implements ICambiosQuery.SaveSolicitudesCambioPendientes
        Return _repository.SaveSolicitudesCambioPendientes(dtSolicitudesMaterias)
    End Function

    Friend Function DeleteSolicitudesCambioPendientes(claveUnica As Long, tipoCambio As Enumeradores.TIPO_CAMBIO) As Boolean Implements ICambiosQuery.DeleteSolicitudesCambioPendientes

        Dim dtResponse As DataTable = _repository.DeleteSolicitudesCambioPendientes(claveUnica, tipoCambio)

        ' Success means at least one row came back and its first cell is zero or greater; a
        ' negative first cell or an empty table reads as failure.
        Return (dtResponse.Rows.Count > 0 AndAlso dtResponse.Rows(0)(0) >= 0)

    End Function

    ''' <summary>
    ''' Although Private, this method is still reachable through ICambiosQuery, which is how
    ''' CambiosService calls it.
    ''' </summary>
    Private Function ProcessCambioCarreraPlan(claveUnica As String,
                                              informacionPlanActual As InformacionPlan,
                                              informacionNuevoPlan As InformacionPlan,
                                              tipoIngreso As Short) As Boolean Implements ICambiosQuery.ProcessCambioCarreraPlan

        Dim dtResponse As DataTable = _repository.ProcessCambioCarreraPlan(claveUnica, informacionPlanActual, informacionNuevoPlan, tipoIngreso)

        If (dtResponse IsNot Nothing AndAlso dtResponse.Rows.Count > 0) Then
            ' Only a first cell equal to 1 counts as success; a null or empty table returns False.
            Return (dtResponse.Rows(0)(0) = 1)
        End If

        Return False
    End Function

    Friend Function SendCorreoInformativo(str_clave_unica As String,
                                               nombre As String,
                                               correo As String,
                                               ciclo As String,
                                               periodo As String,
                                               autorizo As String,
                                               hubo_cambios As Short,
                                               plan As Short,
                                               planNuevo As Short,
                                               generacion As Short,
                                               tipoProceso As Short,
                                               nombreCarrera As String,
                                               nombreCarreraNuevo As String) As Boolean Implements ICambiosQuery.SendCorreoInformativo

        Dim dtResponse As DataTable = _repository.SendCorreoInformativo(str_clave_unica, nombre, correo, ciclo, periodo, autorizo, hubo_cambios, plan, planNuevo, generacion, tipoProceso, nombreCarrera, nombreCarreraNuevo)

        ' Uses the same rule as the delete call: the first row's first cell must be zero or
        ' greater.
        Return (dtResponse.Rows.Count > 0 AndAlso dtResponse.Rows(0)(0) >= 0)

    End Function

End Class
