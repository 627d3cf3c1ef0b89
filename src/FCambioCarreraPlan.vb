' Provides the Windows Forms screen for a student's change of career or study plan, acting as the
' view of a presenter pattern. Each user action (search, combo choices, filters, column sorting,
' grid edits, save/delete, apply, print) is raised as an event, and the SolicitudCambioPresenter
' built in the constructor calls back through ICambioCarreraPlanView to fill combos and the grid,
' switch controls on and off, and show messages or the report. Grid rows are bound to a
' BindingList of SolicitudMateria. A dictionary maps each subject key to its rows so revalidation
' choices can be attached per row. That dictionary must be rebuilt whenever the bound list is
' refilled, which ConfigureDataGridMaterias and UpdateDataGrid both do.
Imports System.ComponentModel
Imports System.IO
Imports SqlHelper

Public Class FCambioCarreraPlan
  Implements ICambioCarreraPlanView

#Region "Eventos"
  ''' <summary>
  ''' Raised by the Enter key and by the detailed search dialog; within this form procesoCambio is
  ''' always passed as True.
  ''' </summary>
  Public Event SearchAlumno(ByVal clave_alumno As Long, ByVal procesoCambio As Boolean) Implements ICambioCarreraPlanView.SearchAlumno
  Public Event LoadNuevaSolicitud() Implements ICambioCarreraPlanView.LoadNuevaSolicitud
  Public Event ChangeSeleccionCicloEscolar(ByVal cicloEscolar As OpcionCbx(Of Calcular_Ciclo_Periodo.CicloEscolar)) Implements ICambioCarreraPlanView.ChangeSeleccionCicloEscolar
  Public Event ChangeSeleccionProfesor(ByVal prof As OpcionCbx(Of ProfesorAutoriza)) Implements ICambioCarreraPlanView.ChangeSeleccionProfesor
  Public Event ChangeSeleccionCarrera(ByVal carrera As OpcionCbx(Of Carrera)) Implements ICambioCarreraPlanView.ChangeSeleccionCarrera
  Public Event ChangeSeleccionPlan(ByVal plan As OpcionCbx(Of Short)) Implements ICambioCarreraPlanView.ChangeSeleccionPlan
  Public Event FilterMaterias(ByVal filtro As enumeradores.FILTRO) Implements ICambioCarreraPlanView.FilterMaterias
  Public Event OrderByColumna(columna As enumeradores.ColumnasDGV) Implements ICambioCarreraPlanView.OrderByColumna
  Public Event ToggleSolicitudesMaterias() Implements ICambioCarreraPlanView.ToggleSolicitudesMaterias
  Public Event ProcessCambio() Implements ICambioCarreraPlanView.ProcessCambio
  Public Event GenerateReporte() Implements ICambioCarreraPlanView.GenerateReporte
  ''' <summary>
  ''' Carries the bound item plus the current values of the revalidation and check cells; a cell
  ''' holding Nothing reaches the handler as 0 and False through VB's implicit conversion.
  ''' </summary>
  Public Event HandleCeldaCambiada(rowIndex As Integer, colIndex As Integer, solicitudMateria As SolicitudMateria,
                                   claveMateriaRevalidada As Integer, seleccionada As Boolean) Implements ICambioCarreraPlanView.HandleCeldaCambiada


#End Region

#Region "Atributos"
  ''' <summary>
  ''' ConfigureDataGridMaterias replaces this list, while RestoreDataGrid and UpdateDataGrid clear
  ''' and refill it in place, so they act on whatever list the grid is currently bound to.
  ''' </summary>
  Private _bsMaterias As BindingList(Of SolicitudMateria) = New BindingList(Of SolicitudMateria)
  ''' <summary>
  ''' Assigned once; no member of this form calls it afterwards, so the form talks to the presenter
  ''' only through its events.
  ''' </summary>
  Private _presenter As ISolicitudCambioPresenter
  Private _frmBusqueda As BuscaAlumnoADetalle.FormBuscaAlumnoADetalle
  ''' <summary>
  ''' Maps SolicitudMateria.Clave to the grid rows showing it; it holds a list because several rows
  ''' may share one key. It stays Nothing until the grid is first configured.
  ''' </summary>
  Private _renglonesPorMateria As Dictionary(Of Integer, List(Of DataGridViewRow))


#End Region

#Region "Constructores"
  ''' <summary>
  ''' InitializeComponent runs first so the controls exist before the presenter is created with a
  ''' reference to this form.
  ''' </summary>
  Public Sub New(connectionString As String, facultad As String, proceso As enumeradores.TIPO_CAMBIO,
                 grupo As String, usuario As String, carreraCoordinador As String)
    'Esta llamada es exigida por el diseñador.
    InitializeComponent()
    'Crear el panel de búsqueda de alumnos
    CrearPanelBusquedaAlumnos(connectionString)
    'Creación del presentador
    _presenter = New SolicitudCambioPresenter(Me, connectionString, facultad, usuario, grupo, carreraCoordinador, proceso)

  End Sub

#End Region

#Region "Load"
  ''' <summary>
  ''' Crea el formulario de búsqueda detallada de alumnos
  ''' </summary>
  ''' <param name="connectionString"></param>
  ''' <remarks></remarks>
  Private Function CrearPanelBusquedaAlumnos(connectionString As String) As BuscaAlumnoADetalle.FormBuscaAlumnoADetalle

    ' The dialog is created once and kept, so every click on the search label reuses the same
    ' instance; the constructor ignores the returned value.
    _frmBusqueda = New BuscaAlumnoADetalle.FormBuscaAlumnoADetalle(connectionString)
    If _frmBusqueda Is Nothing Then
      _frmBusqueda = New BuscaAlumnoADetalle.FormBuscaAlumnoADetalle(connectionString)
    End If

    Return _frmBusqueda

  End Function


  ''' <summary>
  ''' Cargado para que se muestre la ventana del formulario completo
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub FCambioCarreraPlan_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Every selector, the filters and the save button start disabled; only the presenter turns
    ' them on through the Enable methods. Load, Apply and Print keep their designer state.
    EnableFiltros(False)
    EnableSeleccionCiclosEscolares(False)
    EnableSeleccionProfesores(False)
    EnableSeleccionCarreras(False)
    EnableSeleccionPlanes(False)
    EnableBotonSolicitud(False)
  End Sub

#End Region

#Region "Alumno"
  Private Sub ShowMensaje(mensaje As Mensaje) Implements ICambioCarreraPlanView.ShowMensaje
    Call MessageBox.Show(mensaje.Texto, mensaje.Titulo, MessageBoxButtons.OK, mensaje.Icono)
  End Sub

  ''' <summary>
  ''' Returns Yes or No to the presenter so it can decide whether to go on.
  ''' </summary>
  Private Function ShowMensajePregunta(mensaje As Mensaje) As DialogResult Implements ICambioCarreraPlanView.ShowMensajePregunta
    Return MessageBox.Show(mensaje.Texto, mensaje.Titulo, MessageBoxButtons.YesNo, mensaje.Icono)
  End Function


  ''' <summary>
  ''' A null Fotografia makes the MemoryStream constructor throw. The stream is not disposed because
  ''' GDI+ needs it to stay open for the bitmap's lifetime; RestoreInformacionAlumno disposes the
  ''' bitmap later.
  ''' </summary>
  Private Sub ShowInformacionAlumno(alumno As Alumno) Implements ICambioCarreraPlanView.ShowInformacionAlumno
    tbxClaveUnica.Text = alumno.ClaveUnica
    lbNombre.Text = alumno.Nombre
    lbCarreraActual.Text = alumno.InformacionPlan.Carrera.Nombre
    lbPlanActual.Text = alumno.InformacionPlan.Plan
    lbGeneracionActual.Text = alumno.InformacionPlan.Generacion

    'FOTOGRAFÍA
    pbxFotografia.Image = New Bitmap(New MemoryStream(alumno.Fotografia))
  End Sub

  ''' <summary>
  ''' The key text box is left unchanged, so the typed key stays visible while the new search runs.
  ''' </summary>
  Private Sub RestoreInformacionAlumno() Implements ICambioCarreraPlanView.RestoreInformacionAlumno
    'DATOS DEL ALUMNO
    lbNombre.Text = String.Empty
    lbCarreraActual.Text = String.Empty
    lbPlanActual.Text = String.Empty
    lbGeneracionActual.Text = String.Empty
    ' Each search starts here, so the previous student's photo is released.
    pbxFotografia.Image?.Dispose()
    pbxFotografia.Image = Nothing
  End Sub

  ''' <summary>
  ''' Ctrl+V is handled here because pasted text never passes through the KeyPress digit filter.
  ''' Clipboard text is trimmed and inserted only if every character is a digit, so "  1234 "
  ''' inserts "1234" and "12a4" is dropped. An empty clipboard also passes All and replaces the
  ''' selection with nothing. Enter starts a search only when the box is non-empty and all digits,
  ''' so CLng cannot fail there.
  ''' </summary>
  Private Sub TbxClaveUnica_KeyDown(sender As Object, e As KeyEventArgs) Handles tbxClaveUnica.KeyDown
    'Verificar si se trata de Ctrl+V
    If e.Control AndAlso e.KeyCode = Keys.V Then
      'Evitar que el TextBox procese la pulsación
      e.SuppressKeyPress = True
      'Obtener el contenido del portapapeles
      Dim clipboardText = Clipboard.GetText().Trim()
      ' Validar que el contenido del portapapeles sean dígitos
      If clipboardText.All(Function(c) Char.IsDigit(c)) Then
        ' Insertar el texto en la posición del cursor
        tbxClaveUnica.SelectedText = clipboardText
      End If

    ElseIf e.KeyCode = Keys.Return AndAlso Not String.IsNullOrEmpty(tbxClaveUnica.Text) AndAlso tbxClaveUnica.Text.All(Function(c) Char.IsDigit(c)) Then
      ' Text pasted through the context menu or Shift+Insert passes KeyPress, so only digits are searched; MaxLength is 7.
      RaiseEvent SearchAlumno(CLng(tbxClaveUnica.Text), True)
    End If
  End Sub

  ''' <summary>
  ''' ShowDialog blocks until the dialog closes; an empty clave_obtenida means nothing was chosen,
  ''' so no search is raised.
  ''' </summary>
  Private Sub LbBuscarAlumno_Click(sender As Object, e As EventArgs) Handles lbBuscarAlumno.Click
    _frmBusqueda.ShowDialog(Me)
    'Verificar que se haya buscado y seleccionado un alumno
    If Not String.IsNullOrEmpty(_frmBusqueda.clave_obtenida) Then
      RaiseEvent SearchAlumno(CLng(_frmBusqueda.clave_obtenida), True)
    End If
  End Sub

  'SOLO DÍGITOS [0 A 9]
  Private Sub TbxClaveUnica_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tbxClaveUnica.KeyPress
    ' Permitir solo dígitos y teclas de control (por ejemplo, borrar, retroceso)
    If Char.IsControl(e.KeyChar) Then
      Return ' Permitir teclas de control (como el retroceso, etc.)
    End If
    ' Control characters returned above, so Backspace and Ctrl shortcuts still work; any other
    ' non-digit is swallowed by setting Handled.
    If Not Char.IsDigit(e.KeyChar) Then
      ' No es un dígito, cancelar la entrada
      e.Handled = True
    End If
  End Sub
#End Region

#Region "EventosUIGeneral"
  Private Sub UpdateTitulo(titulo As String) Implements ICambioCarreraPlanView.UpdateTitulo
    lbTitulo.Text = titulo
  End Sub

#End Region

#Region "ComboBoxes"
  ''' <summary>
  ''' DisplayMember and ValueMember must match the OpcionCbx property names Texto and Valor. The
  ''' preselection is found with EsIgualA rather than SelectedValue; if nothing matches, the combo
  ''' keeps its default item. Setting SelectedItem from code does not raise
  ''' SelectionChangeCommitted, so the presenter is not notified.
  ''' </summary>
  Private Sub LoadCiclosEscolares(lCiclosEscolares As List(Of OpcionCbx(Of Calcular_Ciclo_Periodo.CicloEscolar)), Optional cicloEscolar As Calcular_Ciclo_Periodo.CicloEscolar = Nothing) Implements ICambioCarreraPlanView.LoadCiclosEscolares
    cbxCiclosEscolares.DataSource = lCiclosEscolares
    cbxCiclosEscolares.DisplayMember = "Texto"
    cbxCiclosEscolares.ValueMember = "Valor"
    If cicloEscolar IsNot Nothing Then
      Dim opcionCicloSeleccionado = lCiclosEscolares.FirstOrDefault(Function(x) x.Item.EsIgualA(cicloEscolar))
      If opcionCicloSeleccionado IsNot Nothing Then
        cbxCiclosEscolares.SelectedItem = opcionCicloSeleccionado
      End If
    End If
  End Sub

  'LOS PROFESORES AUTORIZADORES PUEDEN SER GENERAL O PARA UNA CARRERA EN PARTICULAR
  'POR ELLO, NO SE COLOCARÁ VALOR POR DEFAULT
  Private Sub LoadProfesoresAutorizan(lProfesores As List(Of OpcionCbx(Of ProfesorAutoriza)), Optional rpeProfesorSeleccionado As Long = -1) Implements ICambioCarreraPlanView.LoadProfesoresAutorizan
    ' -1 means no preselection; otherwise the value is matched against each option's Valor.
    cbxProfesores.DataSource = lProfesores
    cbxProfesores.DisplayMember = "Texto"
    cbxProfesores.ValueMember = "Valor"
    If rpeProfesorSeleccionado > -1 Then
      cbxProfesores.SelectedValue = rpeProfesorSeleccionado
    End If
  End Sub

  ''' <summary>
  ''' An empty key leaves the combo on its default item.
  ''' </summary>
  Private Sub LoadCarreras(lCarreras As List(Of OpcionCbx(Of Carrera)), Optional claveCarreraSeleccionada As String = "") Implements ICambioCarreraPlanView.LoadCarreras
    cbxCarreras.DataSource = lCarreras
    cbxCarreras.DisplayMember = "Texto"
    cbxCarreras.ValueMember = "Valor"
    If Not String.IsNullOrEmpty(claveCarreraSeleccionada) Then
      cbxCarreras.SelectedValue = claveCarreraSeleccionada
    End If
  End Sub

  ''' <summary>
  ''' Like the other loaders, -1 means no plan is preselected.
  ''' </summary>
  Private Sub LoadPlanesEstudios(lPlanes As List(Of OpcionCbx(Of Short)), Optional planSeleccionado As Short = -1) Implements ICambioCarreraPlanView.LoadPlanesEstudios
    cbxPlanes.DataSource = lPlanes
    cbxPlanes.DisplayMember = "Texto"
    cbxPlanes.ValueMember = "Valor"
    If planSeleccionado > -1 Then
      cbxPlanes.SelectedValue = planSeleccionado
    End If
  End Sub

  ''' <summary>
  ''' DataSource must be cleared first because WinForms rejects changes to Items while a data source
  ''' is bound.
  ''' </summary>
  Public Sub RestoreComboboxes() Implements ICambioCarreraPlanView.RestoreComboboxes
    cbxCiclosEscolares.DataSource = Nothing
    cbxProfesores.DataSource = Nothing
    cbxCarreras.DataSource = Nothing
    cbxPlanes.DataSource = Nothing
    cbxCiclosEscolares.Items.Clear()
    cbxProfesores.Items.Clear()
    cbxCarreras.Items.Clear()
    cbxPlanes.Items.Clear()
  End Sub

  ''' <summary>
  ''' SelectedIndex 0 needs at least one item; on an empty combo the assignment throws
  ''' ArgumentOutOfRangeException.
  ''' </summary>
  Public Sub RestoreSeleccionCicloEscolar() Implements ICambioCarreraPlanView.RestoreSeleccionCicloEscolar
    cbxCiclosEscolares.SelectedIndex = 0
  End Sub
  ''' <summary>
  ''' Career, plan and professor go back to their first items, and plan and professor are locked
  ''' because they depend on a new career choice, which the presenter handles before enabling them
  ''' again.
  ''' </summary>
  Public Sub RestoreSeleccionCarreras() Implements ICambioCarreraPlanView.RestoreSeleccionCarreras
    cbxCarreras.SelectedIndex = 0
    cbxPlanes.SelectedIndex = 0
    cbxProfesores.SelectedIndex = 0
    EnableSeleccionPlanes(False)
    EnableSeleccionProfesores(False)
  End Sub
  Public Sub RestoreSeleccionProfesores() Implements ICambioCarreraPlanView.RestoreSeleccionProfesores
    cbxProfesores.SelectedIndex = 0
  End Sub
  Public Sub RestoreSeleccionPlanEstudios() Implements ICambioCarreraPlanView.RestoreSeleccionPlanEstudios
    cbxPlanes.SelectedIndex = 0
  End Sub

  Public Sub EnableSeleccionCiclosEscolares(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionCiclosEscolares
    cbxCiclosEscolares.Enabled = activo
  End Sub
  Public Sub EnableSeleccionProfesores(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionProfesores
    cbxProfesores.Enabled = activo
  End Sub
  Public Sub EnableSeleccionCarreras(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionCarreras
    cbxCarreras.Enabled = activo
  End Sub
  Public Sub EnableSeleccionPlanes(activo As Boolean) Implements ICambioCarreraPlanView.EnableSeleccionPlanes
    cbxPlanes.Enabled = activo
  End Sub
  Public Sub EnableBotonCargarMaterias(activo As Boolean) Implements ICambioCarreraPlanView.EnableBotonCargarMaterias
    btnCargarMaterias.Enabled = activo
  End Sub
  ''' <summary>
  ''' Both filter buttons are always switched together.
  ''' </summary>
  Private Sub EnableFiltros(activo As Boolean) Implements ICambioCarreraPlanView.EnableFiltros
    btnMatAprobadas.Enabled = activo
    btnMatTodas.Enabled = activo
  End Sub

  ''' <summary>
  ''' SelectionChangeCommitted fires only for user choices, so programmatic preselection in the Load
  ''' methods is not echoed back. DirectCast throws if the bound item is not an OpcionCbx of the
  ''' expected type.
  ''' </summary>
  Private Sub CbxCiclosEscolares_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxCiclosEscolares.SelectionChangeCommitted
    RaiseEvent ChangeSeleccionCicloEscolar(DirectCast(cbxCiclosEscolares.SelectedItem, OpcionCbx(Of Calcular_Ciclo_Periodo.CicloEscolar)))
  End Sub

  Private Sub CbxProfesores_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxProfesores.SelectionChangeCommitted
    RaiseEvent ChangeSeleccionProfesor(DirectCast(cbxProfesores.SelectedItem, OpcionCbx(Of ProfesorAutoriza)))

  End Sub

  Private Sub CbxCarreras_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxCarreras.SelectionChangeCommitted
    RaiseEvent ChangeSeleccionCarrera(DirectCast(cbxCarreras.SelectedItem, OpcionCbx(Of Carrera)))
  End Sub

  Private Sub CbxPlanes_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cbxPlanes.SelectionChangeCommitted
    RaiseEvent ChangeSeleccionPlan(DirectCast(cbxPlanes.SelectedItem, OpcionCbx(Of Short)))
  End Sub

#End Region

#Region "DataGridView"

  ''' <summary>
  ''' AutoGenerateColumns is off, so only the designer columns appear, addressed by ColumnasDGV
  ''' values used as column indexes. BuildIndicesRenglones must run after binding because grid rows
  ''' exist only once the DataSource is set.
  ''' </summary>
  Private Sub ConfigureDataGridMaterias(lMateriasSolicitud As List(Of SolicitudMateria)) Implements ICambioCarreraPlanView.ConfigureDataGridMaterias
    _bsMaterias = New BindingList(Of SolicitudMateria)(lMateriasSolicitud)
    dgvKardex.AutoGenerateColumns = False

    'Configurar las columnas del Datagrid
    dgvKardex.Columns(enumeradores.ColumnasDGV.Nivel).DataPropertyName = "Nivel"
    dgvKardex.Columns(enumeradores.ColumnasDGV.Clave).DataPropertyName = "Clave"
    dgvKardex.Columns(enumeradores.ColumnasDGV.Nombre).DataPropertyName = "Nombre"
    dgvKardex.Columns(enumeradores.ColumnasDGV.Calificacion).DataPropertyName = "Calificacion"
    dgvKardex.Columns(enumeradores.ColumnasDGV.Oportunidad).DataPropertyName = "Oportunidad"
    dgvKardex.Columns(enumeradores.ColumnasDGV.TipoExamen).DataPropertyName = "TipoExamen"
    dgvKardex.Columns(enumeradores.ColumnasDGV.MateriaRevalidacion).DataPropertyName = "ClaveMateriaSeleccionada"
    dgvKardex.Columns(enumeradores.ColumnasDGV.Seleccionada).DataPropertyName = "Seleccionada"

    dgvKardex.DataSource = Nothing 'se requiere en caso de volver a aplicar el databinding
    dgvKardex.DataSource = _bsMaterias
    BuildIndicesRenglones()
    'Configurar el tamaño de Dropdown del combobox dentro de la tabla de Materias revalidacion
    materiaRevalidacion.DropDownWidth = 500


  End Sub


  ''' <summary>
  ''' Each cell gets its own DataSource, so rows of different subjects can offer different new-plan
  ''' subjects. Keys with no grid row are skipped, and rows whose key is absent keep their previous
  ''' options. A cell value that is not a Clave in its list makes the grid raise DataError.
  ''' </summary>
  Private Sub LoadOpcionesRevalidacion(opcionesPorFila As Dictionary(Of Integer, List(Of MateriaNuevoPlan))) Implements ICambioCarreraPlanView.LoadOpcionesRevalidacion
    If _renglonesPorMateria Is Nothing Then Exit Sub
    For Each kvp In opcionesPorFila
      Dim claveMateria As Integer = kvp.Key
      Dim opciones As List(Of MateriaNuevoPlan) = kvp.Value

      If Not _renglonesPorMateria.ContainsKey(claveMateria) Then
        Continue For
      End If

      For Each row As DataGridViewRow In _renglonesPorMateria(claveMateria)
        Dim cell As DataGridViewComboBoxCell = DirectCast(row.Cells(enumeradores.ColumnasDGV.MateriaRevalidacion), DataGridViewComboBoxCell)
        cell.DataSource = opciones
        cell.DisplayMember = "NombreMostrar"
        cell.ValueMember = "Clave"
      Next

    Next
  End Sub

  ''' <summary>
  ''' Rebuilt from scratch on each call; rows without a SolicitudMateria are skipped. For example,
  ''' rows with keys 101, 101, 205 give {101: [row0, row1], 205: [row2]}.
  ''' </summary>
  Private Sub BuildIndicesRenglones()
    _renglonesPorMateria = New Dictionary(Of Integer, List(Of DataGridViewRow))()

    For Each row As DataGridViewRow In dgvKardex.Rows
      Dim solicitudMateria As SolicitudMateria = TryCast(row.DataBoundItem, SolicitudMateria)
      If solicitudMateria Is Nothing Then Continue For
      Dim key = solicitudMateria.Clave

      If Not _renglonesPorMateria.ContainsKey(key) Then _renglonesPorMateria(key) = New List(Of DataGridViewRow)()
      _renglonesPorMateria(key).Add(row)

    Next
  End Sub


  ''' <summary>
  ''' Runs each time a cell is painted. The Num column shows the 1-based display position, so
  ''' numbering follows the current sort. The exam type column shows the type's Nombre instead of
  ''' the bound object.
  ''' </summary>
  Private Sub DgvKardex_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvKardex.CellFormatting
    'MODIFICACIÓN (On Demand)
    'e.Value es el nuevo valor que se mostrará
    Dim materiaSeleccionada As SolicitudMateria = dgvKardex.Rows(e.RowIndex).DataBoundItem

    Select Case e.ColumnIndex
      Case enumeradores.ColumnasDGV.Num
        e.Value = e.RowIndex + 1

      Case enumeradores.ColumnasDGV.TipoExamen
        e.Value = materiaSeleccionada.MateriaKardex.TipoExamen.Nombre

    End Select


  End Sub

  ''' <summary>
  ''' Runs before every row paint, so selected rows turn light blue as soon as Seleccionada changes;
  ''' text colour is reset to the grid default each time.
  ''' </summary>
  Private Sub DgvKardex_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles dgvKardex.RowPrePaint
    Dim row As DataGridViewRow = dgvKardex.Rows(e.RowIndex)
    Dim solicitudMateria As SolicitudMateria = TryCast(row.DataBoundItem, SolicitudMateria)
    If solicitudMateria Is Nothing Then Exit Sub

    Dim newColor As Color = If(solicitudMateria.Seleccionada, Color.LightBlue, dgvKardex.DefaultCellStyle.BackColor)

    'Formateo de color de fondo
    For Each cell As DataGridViewCell In row.Cells
      If TypeOf cell Is DataGridViewComboBoxCell Then Continue For 'nunca editar combos aqui
      cell.Style.BackColor = newColor
      cell.Style.ForeColor = dgvKardex.DefaultCellStyle.ForeColor
    Next
  End Sub

  ''' <summary>
  ''' Committing at once makes CellValueChanged fire on the checkbox click or combo choice, rather
  ''' than only when the user leaves the cell.
  ''' </summary>
  Private Sub DgvKardex_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dgvKardex.CurrentCellDirtyStateChanged
    'Para obtener el valor inmediatamente de los combobox
    If dgvKardex.IsCurrentCellDirty Then
      dgvKardex.CommitEdit(DataGridViewDataErrorContexts.Commit)
    End If
  End Sub

  ''' <summary>
  ''' Seleccionar y elegir opción de revalidación
  ''' </summary>
  ''' <param name="sender"></param>
  ''' <param name="e"></param>
  ''' <remarks></remarks>
  Private Sub DgvKardex_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvKardex.CellValueChanged
    'Cada vez que se marque o desmarque una materia
    If e.RowIndex < 0 Then Exit Sub
    ' The column index is cast straight to ColumnasDGV, so the enum values must equal the grid
    ' column positions for this filter to work.
    If Not New enumeradores.ColumnasDGV() {enumeradores.ColumnasDGV.MateriaRevalidacion,
                                           enumeradores.ColumnasDGV.Seleccionada}.Contains(CType(e.ColumnIndex, enumeradores.ColumnasDGV)) Then Exit Sub


    ' Rows with no bound SolicitudMateria, such as a placeholder row, are ignored.
    Dim solicitudMateria As SolicitudMateria = dgvKardex.Rows(e.RowIndex).DataBoundItem
    If solicitudMateria Is Nothing Then Exit Sub

    '**************************************************
    ' ACTUALIZAR EL VALOR DE LA PROPIEDAD SELECCIONADA DE LA MATERIA
    '**************************************************
    'Actualizar la materia que se seleccionó, ésto en el modelo
    'copiar el renglón en la tabla de solicitudes en caso de generar una nueva solicitud
    Dim seleccion = dgvKardex.Rows(e.RowIndex).Cells(enumeradores.ColumnasDGV.Seleccionada).Value
    ' Both values are read from the cells after the commit above, whichever of the two columns
    ' changed.
    Dim claveMateriaSeleccionada As Object = dgvKardex.Rows(e.RowIndex).Cells(enumeradores.ColumnasDGV.MateriaRevalidacion).Value

    ' SetSeleccionada and SetMateriaRevalidada write these two cells, which raises this event again,
    ' so a handler that calls them runs again for the same row.
    RaiseEvent HandleCeldaCambiada(e.RowIndex, e.ColumnIndex, solicitudMateria, claveMateriaSeleccionada, seleccion)

    ' Forces a repaint so RowPrePaint applies the new selection colour straight away.
    dgvKardex.Refresh()
  End Sub

  ''' <summary>
  ''' The presenter receives the header's column index as a ColumnasDGV value and decides the order;
  ''' it then refills the grid and calls SetIconoColumna.
  ''' </summary>
  Private Sub DgvKardex_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
    Handles dgvKardex.ColumnHeaderMouseClick
    'Ordenar por columnas
    RaiseEvent OrderByColumna(CType(e.ColumnIndex, enumeradores.ColumnasDGV))
  End Sub

  ''' <summary>
  ''' All glyphs are cleared first, so only the sorted column shows an arrow, ascending or
  ''' descending.
  ''' </summary>
  Private Sub SetIconoColumna(orden As Orden) Implements ICambioCarreraPlanView.SetIconoColumna
    For Each column As DataGridViewColumn In dgvKardex.Columns
      column.HeaderCell.SortGlyphDirection = SortOrder.None
    Next
    dgvKardex.Columns(orden.ColumnaSeleccionada).HeaderCell.SortGlyphDirection =
      If(orden.Ascendente, SortOrder.Ascending, SortOrder.Descending)
  End Sub

  ''' <summary>
  ''' rowIndex must be an existing grid row; the write goes through the cell so the bound item and
  ''' display update together.
  ''' </summary>
  Public Sub SetSeleccionada(rowIndex As Integer, seleccionada As Boolean) Implements ICambioCarreraPlanView.SetSeleccionada
    dgvKardex.Rows(rowIndex).Cells(enumeradores.ColumnasDGV.Seleccionada).Value = seleccionada
  End Sub


  ''' <summary>
  ''' The value must be a Clave in that row's option list for the combo to show it.
  ''' </summary>
  Public Sub SetMateriaRevalidada(rowIndex As Integer, claveMateriaRevalidada As Integer) Implements ICambioCarreraPlanView.SetMateriaRevalidada
    dgvKardex.Rows(rowIndex).Cells(enumeradores.ColumnasDGV.MateriaRevalidacion).Value = claveMateriaRevalidada
  End Sub

  ''' <summary>
  ''' Three text lines plus 6 px of padding; if "A" measures 15 px, new rows get at least 51 px.
  ''' Rows already taller keep their height.
  ''' </summary>
  Private Sub DgvKardex_RowsAdded(sender As Object, e As DataGridViewRowsAddedEventArgs) Handles dgvKardex.RowsAdded
    Dim rowHeight As Integer = TextRenderer.MeasureText("A", dgvKardex.Font).Height
    Dim newHeight As Integer = rowHeight * 3 + 6 ' 3 líneas para la columna de Nombre
    'Solo aumenta si es menor
    For i As Integer = e.RowIndex To e.RowIndex + e.RowCount - 1
      If dgvKardex.Rows(i).Height < newHeight Then
        dgvKardex.Rows(i).Height = newHeight
      End If
    Next
  End Sub

#Region "GridMaterias"

  ''' <summary>
  ''' Clears the bound list in place; the row dictionary is rebuilt only by
  ''' ConfigureDataGridMaterias and UpdateDataGrid.
  ''' </summary>
  Public Sub RestoreDataGrid() Implements ICambioCarreraPlanView.RestoreDataGrid
    _bsMaterias.Clear()

  End Sub

  ''' <summary>
  ''' Used for filtered and sorted results. The grid recreates its rows when the list is refilled,
  ''' so the row dictionary is rebuilt from the new rows.
  ''' </summary>
  Private Sub UpdateDataGrid(lSolicitudesMaterias As List(Of SolicitudMateria)) Implements ICambioCarreraPlanView.UpdateDataGrid
    'Clear the BindingList
    _bsMaterias.Clear()
    'Add sorted list items to the cleared BindingList
    lSolicitudesMaterias.ForEach(Sub(s) _bsMaterias.Add(s))
    BuildIndicesRenglones()
  End Sub

  ''' <summary>
  ''' Applies to the whole grid, including the check and revalidation columns.
  ''' </summary>
  Private Sub EnableDataGrid(habilitado As Boolean) Implements ICambioCarreraPlanView.EnableDataGrid
    dgvKardex.ReadOnly = Not habilitado
  End Sub
#End Region

  Private Sub BtnMatTodas_Click(sender As Object, e As EventArgs) Handles btnMatTodas.Click
    RaiseEvent FilterMaterias(enumeradores.FILTRO.todas)
  End Sub

  Private Sub BtnMatAprobadas_Click(sender As Object, e As EventArgs) Handles btnMatAprobadas.Click
    RaiseEvent FilterMaterias(enumeradores.FILTRO.aprobadas)
  End Sub

  ''' <summary>
  ''' The presenter chooses the colours to show which filter is active.
  ''' </summary>
  Private Sub ChangeBotonesFiltro(colorTodas As Color, colorAprobadas As Color) Implements ICambioCarreraPlanView.ChangeBotonesFiltro
    btnMatTodas.ForeColor = colorTodas
    btnMatAprobadas.ForeColor = colorAprobadas
  End Sub

#End Region

#Region "Solicitud"
  ''' <summary>
  ''' Asks the presenter to load the subjects for a new request from the current selections.
  ''' </summary>
  Private Sub BtnCargarMaterias_Click(sender As Object, e As EventArgs) Handles btnCargarMaterias.Click
    RaiseEvent LoadNuevaSolicitud()
  End Sub

  ''' <summary>
  ''' The same button saves or deletes depending on the mode set by ChangeModoBotonSolicitudes.
  ''' </summary>
  Private Sub BtnSolicitudes_Click(sender As Object, e As EventArgs) Handles btnSolicitudes.Click
    RaiseEvent ToggleSolicitudesMaterias()
  End Sub

  Private Sub EnableBotonAplicarCambio(activar As Boolean) Implements ICambioCarreraPlanView.EnableBotonAplicarCambio
    btnAplicar.Enabled = activar
  End Sub

  Private Sub EnableBotonImprimir(activar As Boolean) Implements ICambioCarreraPlanView.EnableBotonImprimir
    btnImprimir.Enabled = activar
  End Sub


  ''' <summary>
  ''' A saved request shows "Eliminar" in red; an unsaved one shows "Guardar" in blue.
  ''' </summary>
  Public Sub ChangeModoBotonSolicitudes(guardado As Boolean) Implements ICambioCarreraPlanView.ChangeModoBotonSolicitudes
    btnSolicitudes.Text = If(guardado = True, "Eliminar", "Guardar")
    btnSolicitudes.ForeColor = If(guardado = True, Color.Red, Color.Blue)
  End Sub

  Public Sub EnableBotonSolicitud(activo As Boolean) Implements ICambioCarreraPlanView.EnableBotonSolicitud
    btnSolicitudes.Enabled = activo
  End Sub

  ''' <summary>
  ''' The presenter confirms and applies the change.
  ''' </summary>
  Private Sub BtnAplicar_Click(sender As Object, e As EventArgs) Handles btnAplicar.Click
    RaiseEvent ProcessCambio()
  End Sub

  Private Sub BtnImprimir_Click(sender As Object, e As EventArgs) Handles btnImprimir.Click
    RaiseEvent GenerateReporte()
  End Sub


  ''' <summary>
  ''' The report dialog is modal, and Using disposes it once it closes.
  ''' </summary>
  Public Sub ShowReporte(connectionString As String, alumno As Alumno, solicitudCambio As SolicitudCambio, facultad As String) Implements ICambioCarreraPlanView.ShowReporte
    Using frmSol As New FReporte(connectionString, alumno, solicitudCambio, facultad)
      Call frmSol.ShowDialog()
    End Using
  End Sub
#End Region


End Class
