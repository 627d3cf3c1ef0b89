''' <summary>
''' Converts ProfesorDTO records into Profesor objects with RPE, name and description; MapList maps
''' each record in input order into a new list.
''' </summary>
NotInheritable Class ProfesorMappingProfile

    Public Shared Function Map(dto As ProfesorDTO) As Profesor
        Return New Profesor(dto.Rpe, dto.Nombre, dto.Descripcion)
    End Function

    Friend Shared Function MapList(lDto As List(Of ProfesorDTO)) As List(Of Profesor)

        Dim lProfesores As New List(Of Profesor)

        For Each dto As ProfesorDTO In lDto
            lProfesores.Add(Map(dto))
        Next

        Return lProfesores

    End Function

End Class
