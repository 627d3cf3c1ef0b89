''' <summary>
''' Turns ProfesoresRepository DataTables into domain results. Each method calls one repository
''' method and returns an empty value (a new list, a new Profesor or String.Empty) when the table is
''' Nothing or has no rows. Otherwise rows are mapped by MiniMapper into DTOs, then converted to
''' domain objects by a mapping profile. Single-person lookups keep only the first row, so callers
''' never receive Nothing.
''' </summary>
Friend Class ProfesoresQuery
    Implements IProfesoresQuery


    Private ReadOnly _repository As ProfesoresRepository

    Friend Sub New(repository As ProfesoresRepository)
        _repository = repository
    End Sub


    Friend Function GetProfesoresAutorizan(tipoGrupo As String, carrera As String) As List(Of ProfesorAutoriza) Implements IProfesoresQuery.GetProfesoresAutorizan

        Dim dtProfesores As DataTable = _repository.GetProfesoresAutorizan(tipoGrupo, carrera)

        If dtProfesores Is Nothing OrElse dtProfesores.Rows.Count = 0 Then
            Return New List(Of ProfesorAutoriza)
        End If

        ' Mapping runs in two stages: DataRows become DTOs first, then the profile converts the
        ' DTO list to ProfesorAutoriza objects.
        Dim listProfesoresDTO As List(Of ProfesorAutorizaDTO) = MiniMapper.MapList(Of ProfesorAutorizaDTO)(dtProfesores)
        Dim listProfesores As List(Of ProfesorAutoriza) = ProfesorAutorizaMappingProfile.MapList(listProfesoresDTO)

        Return listProfesores

    End Function

    Friend Function GetCoordinadorCarrera(idFacultad As String, carrera As String) As Profesor Implements IProfesoresQuery.GetCoordinadorCarrera

        Dim dtProfesor As DataTable = _repository.GetCoordinadorCarrera(idFacultad, carrera)

        If dtProfesor Is Nothing OrElse dtProfesor.Rows.Count = 0 Then
            Return New Profesor
        End If

        Dim profesoresDto As List(Of ProfesorDTO) = MiniMapper.MapList(Of ProfesorDTO)(dtProfesor)
        ' Only Item(0) is used, so if the query finds several current coordinators, the rest are
        ' ignored.
        Dim profesorMapeado As Profesor = ProfesorMappingProfile.Map(profesoresDto.Item(0))

        Return profesorMapeado

    End Function

    Friend Function GetSecretarioServiciosEscolares() As Profesor Implements IProfesoresQuery.GetSecretarioServiciosEscolares

        Dim dtProfesor As DataTable = _repository.GetSecretariosServiciosEscolares()

        If dtProfesor Is Nothing OrElse dtProfesor.Rows.Count = 0 Then
            ' A default Profesor is returned instead of Nothing, so callers must inspect its
            ' fields to detect that no secretary was found.
            Return New Profesor
        End If

        Dim profesoresDto As List(Of ProfesorDTO) = MiniMapper.MapList(Of ProfesorDTO)(dtProfesor)
        Dim profesorMapeado As Profesor = ProfesorMappingProfile.Map(profesoresDto.Item(0))

        Return profesorMapeado

    End Function

    Friend Function GetCorreosProfesores(idFacultad As String) As String Implements IProfesoresQuery.GetCorreosProfesores

        Dim dtCorreos As DataTable = _repository.GetCorreosProfesores(idFacultad)

        If dtCorreos Is Nothing OrElse dtCorreos.Rows.Count = 0 Then
            Return String.Empty
        End If

        ' The repository query always yields one row with an emails column. When no addresses
        ' match, that value is NULL, and DBNull.ToString gives String.Empty, the same as the
        ' no-rows branch.
        Dim correo As String = dtCorreos.Rows(0)("emails").ToString()

        Return correo

    End Function


End Class
