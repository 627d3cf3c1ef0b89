''' <summary>
''' Converts ProfesorAutorizaDTO records into ProfesorAutoriza objects carrying RPE, name,
''' description and career key; MapList maps each record in input order into a new list.
''' </summary>
NotInheritable Class ProfesorAutorizaMappingProfile

    Public Shared Function Map(dto As ProfesorAutorizaDTO) As ProfesorAutoriza
        Return New ProfesorAutoriza(dto.Rpe, dto.Nombre, dto.Descripcion, dto.ClaveCarrera)
    End Function

    Friend Shared Function MapList(lDto As List(Of ProfesorAutorizaDTO)) As List(Of ProfesorAutoriza)

        Dim lProfesores As New List(Of ProfesorAutoriza)

        For Each dto As ProfesorAutorizaDTO In lDto
            lProfesores.Add(Map(dto))
        Next

        Return lProfesores

    End Function

End Class
