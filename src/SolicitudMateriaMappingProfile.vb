''' <summary>
''' Turns request-row DTOs into SolicitudMateria objects: MapList walks the list in order and hands
''' each DTO to Map, which copies the record fields into a MateriaKardex and then picks the
''' request's form from ClaveRevalidada.
''' </summary>
NotInheritable Class SolicitudMateriaMappingProfile

    ''' <summary>
    ''' A row that brings a revalidated subject (a saved request's row) gets that subject and is
    ''' marked. Any other row gets the empty subject and is unmarked.
    ''' </summary>
    Public Shared Function Map(dto As SolicitudMateriaDTO) As SolicitudMateria
        ' Every row builds its grade record the same way, with TipoExamen rebuilt from the DTO's
        ' key and name pair.
        Dim materiaKardex As New MateriaKardex(dto.Clave, dto.Nombre, dto.Nivel) With {
            .Calificacion = dto.Calificacion,
            .Oportunidad = dto.Oportunidad,
            .TipoExamen = New TipoExamen(dto.ClaveTipoExamen, dto.NombreTipoExamen),
            .Ciclo = dto.Ciclo,
            .Periodo = dto.Periodo,
            .Grupo = dto.Grupo,
            .RpeProfesor = dto.RpeProfesor,
            .FechaActa = dto.FechaActa,
            .FechaEntregaCalificaciones = dto.FechaEntregaCalificaciones,
            .NumeroActa = dto.NumeroActa,
            .EstadoMateria = dto.EstadoMateria,
            .NumeroAsistencias = dto.NumeroAsistencias,
            .IdTipoModalidad = dto.IdTipoModalidad,
            .Mesregularizacion = dto.Mesregularizacion,
            .IdModalidadSd = dto.IdModalidadSd,
            .ClaveTipoAutorizacion = dto.ClaveTipoAutorizacion,
            .TipoRegistroKardex = dto.TipoRegistroKardex
        }

        ' Only a positive key counts as revalidated, so 0 or -1 falls through to the unmarked form
        ' below.
        If dto.ClaveRevalidada > 0 Then
            Return New SolicitudMateria(materiaKardex, New Materia(dto.ClaveRevalidada, dto.NombreRevalidada, dto.NivelRevalidada), True)
        End If
        Return New SolicitudMateria(materiaKardex)
    End Function

    ''' <summary>
    ''' The result keeps the input's order and count, one request per DTO, and an empty list gives
    ''' an empty list.
    ''' </summary>
    Friend Shared Function MapList(lDto As List(Of SolicitudMateriaDTO)) As List(Of SolicitudMateria)

        Dim lSolicitudes As New List(Of SolicitudMateria)

        For Each dto As SolicitudMateriaDTO In lDto
            lSolicitudes.Add(Map(dto))
        Next

        Return lSolicitudes

    End Function

End Class
