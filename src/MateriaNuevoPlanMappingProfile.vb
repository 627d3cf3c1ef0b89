''' <summary>
''' Builds MateriaNuevoPlan objects from MateriaNuevoPlanDTO records, keeping each subject's key,
''' name, level and original subject key; Map declares Materia as its return type, and MapList
''' collects results in input order.
''' </summary>
NotInheritable Class MateriaNuevoPlanMappingProfile

    Public Shared Function Map(dto As MateriaNuevoPlanDTO) As Materia
        Return New MateriaNuevoPlan(dto.Clave, dto.Nombre, dto.Nivel, dto.ClaveMateriaOriginal)
    End Function

    Friend Shared Function MapList(lDto As List(Of MateriaNuevoPlanDTO)) As List(Of MateriaNuevoPlan)

        Dim lMaterias As New List(Of MateriaNuevoPlan)

        For Each dto As MateriaNuevoPlanDTO In lDto
            lMaterias.Add(Map(dto))
        Next

        Return lMaterias

    End Function

End Class
