''' <summary>
''' Turns CarreraDTO records into Carrera objects holding only key and name; MapList maps each item
''' in input order and returns an empty list for an empty input.
''' </summary>
NotInheritable Class CarreraMappingProfile

    Public Shared Function Map(dto As CarreraDTO) As Carrera
        Return New Carrera(dto.Clave, dto.Nombre)
    End Function

    Friend Shared Function MapList(lDto As List(Of CarreraDTO)) As List(Of Carrera)

        Dim lCarreras As New List(Of Carrera)

        For Each dto As CarreraDTO In lDto
            lCarreras.Add(Map(dto))
        Next

        Return lCarreras

    End Function

End Class
