' Reads the career catalogue and the current study plans of a career using inline SQL text (the
' False flag). Results are returned as raw DataTables.
Imports SqlHelper

Friend Class CarreraPlanRepository
    Inherits SqlRepositoryBase

    'Declaraciones
    '************************************************

    Friend Sub New(connectionString As String)
        MyBase.New(connectionString)
    End Sub

    'Metodos de consulta
    '************************************************

    ''' <summary>
    ''' Select all the current and valid carreras
    ''' </summary>
    ''' <returns></returns>
    Friend Function GetCarreras() As DataTable

        ' Only careers with clave_grado 'L' are returned, and claves 888 and 999 are always
        ' excluded. There is no ORDER BY, so row order is whatever the server returns.
        Dim consultaEjecutar As String = "SELECT 
                                   clave_carrera, 
                                    nombre
                                  FROM Carreras
                                  WHERE 
                                      clave_grado = 'L'
                                      AND clave_carrera not in(888,999)"

        Return _consultor.Ejecutar(consultaEjecutar, False, SqlHelper.Enumeradores.TipoResultado.DataTable, Nothing)

    End Function

    ''' <summary>
    ''' Get all the current study plans available for a Carrera
    ''' </summary>
    ''' <param name="carrera"></param>
    ''' <returns></returns>
    Friend Function GetPlanesEstudios(carrera As String) As DataTable

        ' The career is bound as @carrera instead of being concatenated into the text.
        ' plan_vigente = 1 limits the result to current plans.
        Dim consultaEjecutar As String = "SELECT clave_plan_estudios
                                  FROM PlanesEstudios
                                  WHERE clave_carrera = @carrera
                                  AND plan_vigente = 1"

        Dim parametros As New Dictionary(Of String, Object)
        parametros.Add("@carrera", carrera)

        Return _consultor.Ejecutar(consultaEjecutar, False, SqlHelper.Enumeradores.TipoResultado.DataTable, parametros)

    End Function


End Class
