''' <summary>
''' Converts AlumnoDTO records into Alumno objects, first packing the career, plan, generation,
''' specialization and period fields into an InformacionPlan; MapList applies Map to each item in
''' input order.
''' </summary>
NotInheritable Class AlumnoMappingProfile

    Public Shared Function Map(dto As AlumnoDTO) As Alumno

        Dim informacionPlan = New InformacionPlan(dto.ClaveCarrera, dto.NombreCarrera, dto.ClavePlan, dto.Generacion, dto.AreaEspecializacion, dto.TipoPeriodo)
        Return New Alumno(dto.ClaveUnica, dto.Nombre, dto.Sexo, dto.Fotografia, informacionPlan)

    End Function

    Friend Shared Function MapList(lDto As List(Of AlumnoDTO)) As List(Of Alumno)

        Dim lAlumnos As New List(Of Alumno)

        For Each dto As AlumnoDTO In lDto
            lAlumnos.Add(Map(dto))
        Next

        Return lAlumnos

    End Function

End Class
