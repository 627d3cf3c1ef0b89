' Stand-in for the in-house Calcular_Ciclo_Periodo term calculator, which can't be had here. It reads
' the terms of a period type and their dates from the database (CiclosEscolares, DetallesPeriodos).
Imports SqlHelper

Namespace Calcular_Ciclo_Periodo

    Public Class CicloEscolar
        Public ReadOnly Property Ciclo As String
        Public ReadOnly Property Periodo As String

        ''' <summary>
        ''' The empty term: no cycle and no period.
        ''' </summary>
        Public Sub New()
            Me.New(String.Empty, String.Empty)
        End Sub

        Public Sub New(ciclo As String, periodo As String)
            _Ciclo = ciclo
            _Periodo = periodo
        End Sub

        Public Function EsIgualA(otro As CicloEscolar) As Boolean
            Return otro IsNot Nothing AndAlso Ciclo = otro.Ciclo AndAlso Periodo = otro.Periodo
        End Function

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(Ciclo), String.Empty, $"{Ciclo}-{Periodo}")
        End Function
    End Class

    Public Class CiclosEscolaresActualYAnterior
        Public Property CicloEscolarActual As New CicloEscolar
        Public Property CicloEscolarAnterior As New CicloEscolar
    End Class

    Public Class CiclosEscolaresFacade
        Private ReadOnly _consultor As ConsultorSQL

        Public Sub New(connectionString As String)
            _consultor = New ConsultorSQL(connectionString)
        End Sub

        ''' <summary>
        ''' The term of the period type whose dates hold fecha, and the term of that type before it
        ''' (left empty when incluirAnterior is False). A date outside every term gives an empty
        ''' current term.
        ''' </summary>
        Public Function GetCicloEscolarActualYAnterior(tipoPeriodo As Short, fecha As Date, incluirAnterior As Boolean) As CiclosEscolaresActualYAnterior
            Dim sql As String = "SELECT CE.clave_ciclo_escolar, CE.periodo, CE.fecha_termino
                                 FROM CiclosEscolares CE
                                 INNER JOIN DetallesPeriodos DP ON DP.periodo = CE.periodo
                                 WHERE DP.clave_tipo_periodo = @tipo_periodo AND CE.fecha_inicio <= @fecha
                                 ORDER BY CE.fecha_inicio DESC
                                 LIMIT 2"
            Dim parametros As New Dictionary(Of String, Object) From {{"@tipo_periodo", tipoPeriodo}, {"@fecha", fecha.Date}}
            Dim filas = _consultor.Ejecutar(sql, False, TipoResultado.DataTable, parametros).Rows
            Dim resultado As New CiclosEscolaresActualYAnterior

            If filas.Count = 0 OrElse CDate(filas(0)("fecha_termino")) < fecha.Date Then Return resultado
            resultado.CicloEscolarActual = New CicloEscolar(filas(0)("clave_ciclo_escolar").ToString(), filas(0)("periodo").ToString())
            If incluirAnterior AndAlso filas.Count > 1 Then
                resultado.CicloEscolarAnterior = New CicloEscolar(filas(1)("clave_ciclo_escolar").ToString(), filas(1)("periodo").ToString())
            End If
            Return resultado
        End Function
    End Class

End Namespace
