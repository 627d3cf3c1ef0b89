' Stand-in for the in-house SqlHelper data library, which can't be had here. It hands every call
' on to PostgreSQL through Npgsql; values go untyped, so the server casts them as the column needs.
Imports System.Globalization
Imports Npgsql
Imports NpgsqlTypes

Namespace SqlHelper

    Public Module Enumeradores
        Public Enum TipoResultado
            DataTable
        End Enum
    End Module

    Public Class ConsultorSQL
        Private ReadOnly _connectionString As String

        Public Sub New(connectionString As String)
            _connectionString = connectionString
        End Sub

        ''' <summary>
        ''' Runs SQL text as given, or calls the function named by sql as
        ''' SELECT * FROM name(param => value, ...), and returns its rows.
        ''' </summary>
        Public Function Ejecutar(sql As String, esProcedimiento As Boolean, tipoResultado As TipoResultado,
                                 parametros As Dictionary(Of String, Object)) As DataTable
            Dim valores = If(parametros, New Dictionary(Of String, Object)).ToDictionary(Function(p) p.Key.TrimStart("@"c), Function(p) p.Value)
            If esProcedimiento Then
                sql = $"SELECT * FROM {sql}({String.Join(", ", valores.Keys.Select(Function(n) $"{n} => @{n}"))})"
            End If

            Using conexion As New NpgsqlConnection(_connectionString)
                conexion.Open()
                Using comando As New NpgsqlCommand(sql, conexion)
                    For Each par In valores
                        comando.Parameters.Add(CrearParametro(par.Key, par.Value))
                    Next
                    Dim tabla As New DataTable()
                    Using lector = comando.ExecuteReader()
                        tabla.Load(lector)
                    End Using
                    Return tabla
                End Using
            End Using
        End Function

        ''' <summary>
        ''' Inserts every row of the table into tabla, in one transaction. columnMap pairs each source
        ''' column with its destination column.
        ''' </summary>
        Public Function BulkInsert(tabla As String, datos As DataTable, columnMap As Dictionary(Of String, String)) As Boolean
            Dim origen = columnMap.Keys.ToList()
            Dim sql = $"INSERT INTO {tabla} ({String.Join(", ", columnMap.Values)}) VALUES ({String.Join(", ", origen.Select(Function(c, i) $"@p{i}"))})"

            Using conexion As New NpgsqlConnection(_connectionString)
                conexion.Open()
                Using transaccion = conexion.BeginTransaction()
                    For Each fila As DataRow In datos.Rows
                        Using comando As New NpgsqlCommand(sql, conexion, transaccion)
                            For i = 0 To origen.Count - 1
                                comando.Parameters.Add(CrearParametro($"p{i}", fila(origen(i))))
                            Next
                            comando.ExecuteNonQuery()
                        End Using
                    Next
                    transaccion.Commit()
                End Using
            End Using
            Return True
        End Function

        Private Shared Function CrearParametro(nombre As String, valor As Object) As NpgsqlParameter
            Dim texto As Object
            If valor Is Nothing OrElse TypeOf valor Is DBNull Then
                texto = DBNull.Value
            ElseIf TypeOf valor Is [Enum] Then
                texto = Convert.ToInt64(valor).ToString(CultureInfo.InvariantCulture)
            ElseIf TypeOf valor Is Date Then
                texto = CDate(valor).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
            Else
                texto = Convert.ToString(valor, CultureInfo.InvariantCulture)
            End If
            Return New NpgsqlParameter(nombre, NpgsqlDbType.Unknown) With {.Value = texto}
        End Function

    End Class

End Namespace
