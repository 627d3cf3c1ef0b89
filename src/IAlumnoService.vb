' Loads a student by key and checks their activity in a school cycle.
Imports Calcular_Ciclo_Periodo
Interface IAlumnoService
    Function GetInfoAlumno(ByVal claveUnica As String) As AlumnoResponse
    Function ValidateActividad(ByVal claveUnica As String, ByVal cicloEscolar As CicloEscolar) As Response
End Interface
