''' <summary>
''' Whether the student is enrolled or pre-enrolled in the chosen term or a later one.
''' </summary>
Public Class Actividad

    Public ReadOnly Property InscripcionesActivas As Boolean
    Public ReadOnly Property PreinscripcionesActivas As Boolean

    Public Sub New(inscripcionesActivas As Boolean, preinscripcionesActivas As Boolean)
        _InscripcionesActivas = inscripcionesActivas
        _PreinscripcionesActivas = preinscripcionesActivas
    End Sub

End Class

''' <summary>
''' Filled by MiniMapper.MapList from the columns inscripciones_activas and
''' preinscripciones_activas; a column that is absent or DBNull leaves its flag False.
''' </summary>
Friend Class ActividadDTO
    <MapFromAttribute("inscripciones_activas")> Public Property InscripcionesActivas As Boolean
    <MapFromAttribute("preinscripciones_activas")> Public Property PreinscripcionesActivas As Boolean
End Class

NotInheritable Class ActividadMappingProfile

    ''' <summary>
    ''' Copies both flags into the read-only Actividad, so callers never keep the mutable DTO.
    ''' </summary>
    Public Shared Function Map(dto As ActividadDTO) As Actividad
        Return New Actividad(dto.InscripcionesActivas, dto.PreinscripcionesActivas)
    End Function

End Class
