Imports Microsoft.Reporting.WinForms

''' <summary>
''' Prepares the table rows and the text parameters for the recognition letter report.
''' </summary>
Friend Class ReporteService
    Implements IReporteService

    Private ReadOnly _reporteQuery As IReporteQuery
    Private ReadOnly _profesoresQuery As IProfesoresQuery
    ''' <summary>
    ''' The same table instance is reused and cleared on every call, so a ReportDataSource returned
    ''' earlier loses its rows when the report is generated again.
    ''' </summary>
    Private _dtReporte As DataTable

    Public Sub New(reporteQuery As IReporteQuery, profesoresQuery As IProfesoresQuery)
        _reporteQuery = reporteQuery
        _profesoresQuery = profesoresQuery
    End Sub

#Region "Plan tabla"

    ''' <summary>
    ''' Genera el reportDataSource
    ''' </summary>
    Friend Function GetReporteCambiosCarreraPlan(LSolicitudesMateriasMarcadas As List(Of SolicitudMateria)) As ReportDataSource Implements IReporteService.GetReporteCambiosCarreraPlan
        ' rank is 1-based in the order the marked list is given.
        Dim index As Short = 0

        'Crear la tabla
        CreateTablaReporte()

        'Crear los rows
        For Each solicitudMateria In LSolicitudesMateriasMarcadas
            AddRowInDtReporte(index + 1, solicitudMateria)
            index += 1
        Next

        ' The name must match the dataset name in the report definition.
        Return New ReportDataSource("reporteMaterias", _dtReporte)
    End Function

    Private Sub CreateTablaReporte()
        ' Reuse keeps the existing column schema and drops only the rows.
        If _dtReporte IsNot Nothing Then
            _dtReporte.Rows.Clear()
            Exit Sub
        End If

        _dtReporte = New DataTable
        With _dtReporte.Columns
            ' Column names and order must match the report fields and the object array in
            ' AddRowInDtReporte.
            .Add("rank", GetType(Integer))
            .Add("materia_original", GetType(String))
            .Add("calificacion_original", GetType(String))
            .Add("materia_revalidada", GetType(String))
            .Add("calificacion_revalidada", GetType(String))
        End With

    End Sub

    Private Sub AddRowInDtReporte(index As Short, solicitudMateria As SolicitudMateria)
        ' Both grade columns take MateriaKardex.Calificacion: the recognised subject shows the
        ' original grade. MateriaRevalidacion must already be set for every marked row.
        _dtReporte.Rows.Add(New Object() {
             index,
             solicitudMateria.MateriaKardex.Nombre, solicitudMateria.MateriaKardex.Calificacion,
             solicitudMateria.MateriaRevalidacion.Nombre, solicitudMateria.MateriaKardex.Calificacion
         })
    End Sub

    ''' <summary>
    ''' Regresa los parámetros que se necesita al reporte para poder emitirse
    ''' </summary>
    Friend Function GetParametrosReporte(alumno As Alumno, facultad As String, informacionNuevoPlan As InformacionPlan, tipoCambio As enumeradores.TIPO_CAMBIO) As List(Of ReportParameter) Implements IReporteService.GetParametrosReporte
        'Crear el listado de parámetros
        Dim lista As New List(Of ReportParameter)()

        'Obtener info del coordinador para ver si se reporta
        Dim coordinador As Profesor = _profesoresQuery.GetCoordinadorCarrera(facultad, informacionNuevoPlan.Carrera.Clave)

        'Obtenemos el reporte
        Dim reporte As String = GenerarTextoReporte(alumno, informacionNuevoPlan)

        'Validamos si hay coordinador
        If coordinador IsNot Nothing Then
            'Buscar al secretario de servicios escolares
            Dim secretarioSE = _profesoresQuery.GetSecretarioServiciosEscolares()

            'Obtenemos el nombre de la facultad
            Dim nombreFacultad As String = _reporteQuery.GetNombreFacultad()

            'Agregar los paramentros
            lista.Add(New ReportParameter("Report_coordinador", "________________________________________" & vbCrLf & coordinador.Nombre & vbCrLf & coordinador.Descripcion))
            lista.Add(New ReportParameter("Report_descripcion", reporte))
            lista.Add(New ReportParameter("Report_copias", "ccp. Secretaría Escolar." & vbCrLf &
                                                           "ccp. Departamento de Computación." & vbCrLf &
                                                           "ccp. Coordinador de la Carrera." & vbCrLf &
                                                           "ccp. Interesado"
                                                           ))

            'Secretario de Servicios Escolares
            lista.Add(New ReportParameter("Report_Secretario", secretarioSE.Nombre))
            ' Yields "DE LA " followed by the faculty name in upper case.
            lista.Add(New ReportParameter("Report_facultad", $"DE LA { nombreFacultad.ToUpper() }"))
            lista.Add(New ReportParameter("Report_No", 0))
        End If

        Return lista
    End Function

    ''' <summary>
    ''' Genera el texto que está en el reporte.
    ''' En caso de que el texto tenga que cambiar, o tener un estilo diferente, modificar esta función.
    ''' </summary>
    Private Function GenerarTextoReporte(alumno As Alumno, informacionNuevoPlan As InformacionPlan) As String
        ' Sexo "M" gives "el alumno". Any other value, including empty, gives "la alumna". The
        ' text compares the student's current plan with the new plan.
        Return "Por este conducto, informo a usted que, de acuerdo con la revalidación entre los planes de estudio de las carreras de " &
            $"{alumno.InformacionPlan.Carrera.Nombre}, plan {alumno.InformacionPlan.Plan} y de {informacionNuevoPlan.Carrera.Nombre}, plan {informacionNuevoPlan.Plan}, " &
            $"{ If(alumno.Sexo = "M", "el alumno", "la alumna")} { alumno.Nombre }, con clave única { alumno.ClaveUnica } tiene acreditadas las siguientes materias."
    End Function

#End Region

End Class
