''' <summary>
''' Reads the careers, and the plan numbers of one career, from CarreraPlanRepository, returning
''' empty lists when the repository gives no table or no rows. Careers go through MiniMapper and
''' CarreraMappingProfile, while plans are read straight from the clave_plan_estudios column.
''' </summary>
Class CarreraPlanQuery
    Implements ICarreraPlanQuery

    Private ReadOnly _repository As CarreraPlanRepository

    Friend Sub New(repository As CarreraPlanRepository)
        _repository = repository
    End Sub

    Friend Function GetCarreras() As List(Of Carrera) Implements ICarreraPlanQuery.GetCarreras

        Dim dt As DataTable = _repository.GetCarreras()

        If (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            Return New List(Of Carrera)
        End If

        Dim lDtoCarreras As List(Of CarreraDTO) = MiniMapper.MapList(Of CarreraDTO)(dt)

        Dim lCarreras As List(Of Carrera) = CarreraMappingProfile.MapList(lDtoCarreras)

        Return lCarreras

    End Function

    Friend Function GetPlanesEstudios(carrera As String) As List(Of Short) Implements ICarreraPlanQuery.GetPlanesEstudios

        Dim dt As DataTable = _repository.GetPlanesEstudios(carrera)

        If (dt Is Nothing OrElse dt.Rows.Count = 0) Then
            Return New List(Of Short)
        End If

        ' CType on each row's clave_plan_estudios throws on DBNull or a value beyond Short's
        ' range; list order follows the table's rows.
        Dim lPlanes As List(Of Short) = (From r In dt.AsEnumerable
                                         Select CType(r("clave_plan_estudios"), Short)).ToList

        Return lPlanes

    End Function

End Class
