' Declares queries that fetch students by unique key and a student's activity for a school cycle.
Imports Calcular_Ciclo_Periodo
Friend Interface IAlumnoQuery
    Function GetAlumnos(clave_unica As String) As List(Of Alumno)
    Function GetActividad(claveUnica As String, cicloEscolar As CicloEscolar) As Actividad
End Interface
