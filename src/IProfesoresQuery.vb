''' <summary>
''' Looks up authorizing teachers, career coordinators, the school-services secretary and a
''' faculty's teacher e-mails as one string.
''' </summary>
Interface IProfesoresQuery
    Function GetProfesoresAutorizan(tipoGrupo As String, carrera As String) As List(Of ProfesorAutoriza)
    Function GetCoordinadorCarrera(idFacultad As String, carrera As String) As Profesor
    Function GetSecretarioServiciosEscolares() As Profesor
    Function GetCorreosProfesores(idFacultad As String) As String
End Interface
