''' <summary>
''' Shared enumerations for screens, change type, subject filters and grid columns. TIPO_CAMBIO
''' starts noAplica at 0, so carrera is 1 and plan is 2, and ColumnasDGV runs from Num to
''' Seleccionada.
''' </summary>
Public Module enumeradores
    Public Enum PANTALLA
        edicionSolicitud
        edicionMaterias
        finalizacion
    End Enum

    Public Enum TIPO_CAMBIO
        noAplica = 0
        carrera
        plan
    End Enum

    Public Enum FILTRO
        ninguno
        todas
        aprobadas
    End Enum

    Public Enum ColumnasDGV
        Num
        Nivel
        Clave
        Nombre
        Calificacion
        Oportunidad
        TipoExamen
        MateriaRevalidacion
        Seleccionada
    End Enum
End Module
