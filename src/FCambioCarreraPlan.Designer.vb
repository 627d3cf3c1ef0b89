<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCambioCarreraPlan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle18 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle19 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle20 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle21 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle25 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle22 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.cbxProfesores = New System.Windows.Forms.ComboBox()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.dgvKardex = New System.Windows.Forms.DataGridView()
    Me.num = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.nivel = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.clave = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.nombre = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.calificacion = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.oportunidad = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.tipoExamen = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.materiaRevalidacion = New System.Windows.Forms.DataGridViewComboBoxColumn()
    Me.seleccionada = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.cbxPlanes = New System.Windows.Forms.ComboBox()
    Me.btnMatAprobadas = New System.Windows.Forms.Button()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.lab_carrera = New System.Windows.Forms.Label()
    Me.cbxCarreras = New System.Windows.Forms.ComboBox()
    Me.btnSolicitudes = New System.Windows.Forms.Button()
    Me.lbTitulo = New System.Windows.Forms.Label()
    Me.btnAplicar = New System.Windows.Forms.Button()
    Me.btnImprimir = New System.Windows.Forms.Button()
    Me.btnMatTodas = New System.Windows.Forms.Button()
    Me.Label11 = New System.Windows.Forms.Label()
    Me.btnCargarMaterias = New System.Windows.Forms.Button()
    Me.gbxAlumno = New System.Windows.Forms.GroupBox()
    Me.lbGeneracionActual = New System.Windows.Forms.Label()
    Me.lbPlanActual = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.pbxFotografia = New System.Windows.Forms.PictureBox()
    Me.lbNombre = New System.Windows.Forms.Label()
    Me.lbCarreraActual = New System.Windows.Forms.Label()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.tbxClaveUnica = New System.Windows.Forms.TextBox()
    Me.lbBuscarAlumno = New System.Windows.Forms.Label()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.gbxSolicitud = New System.Windows.Forms.GroupBox()
    Me.cbxCiclosEscolares = New System.Windows.Forms.ComboBox()
    Me.Label1 = New System.Windows.Forms.Label()
    CType(Me.dgvKardex, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.gbxAlumno.SuspendLayout()
    CType(Me.pbxFotografia, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.gbxSolicitud.SuspendLayout()
    Me.SuspendLayout()
    '
    'cbxProfesores
    '
    Me.cbxProfesores.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
    Me.cbxProfesores.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.cbxProfesores.BackColor = System.Drawing.Color.White
    Me.cbxProfesores.DisplayMember = "rpe_profesor"
    Me.cbxProfesores.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxProfesores.Enabled = False
    Me.cbxProfesores.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cbxProfesores.ForeColor = System.Drawing.Color.Black
    Me.cbxProfesores.FormattingEnabled = True
    Me.cbxProfesores.Location = New System.Drawing.Point(142, 100)
    Me.cbxProfesores.Name = "cbxProfesores"
    Me.cbxProfesores.Size = New System.Drawing.Size(359, 25)
    Me.cbxProfesores.TabIndex = 3
    '
    'Label6
    '
    Me.Label6.AutoSize = True
    Me.Label6.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label6.ForeColor = System.Drawing.Color.Blue
    Me.Label6.Location = New System.Drawing.Point(20, 72)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(93, 18)
    Me.Label6.TabIndex = 0
    Me.Label6.Text = "Nuevo plan:"
    '
    'dgvKardex
    '
    Me.dgvKardex.AllowUserToAddRows = False
    Me.dgvKardex.AllowUserToDeleteRows = False
    Me.dgvKardex.AllowUserToResizeColumns = False
    Me.dgvKardex.AllowUserToResizeRows = False
    Me.dgvKardex.BackgroundColor = System.Drawing.Color.White
    DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    DataGridViewCellStyle16.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle16.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle16.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle16.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle16.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle16.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.dgvKardex.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle16
    Me.dgvKardex.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dgvKardex.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.num, Me.nivel, Me.clave, Me.nombre, Me.calificacion, Me.oportunidad, Me.tipoExamen, Me.materiaRevalidacion, Me.seleccionada})
    Me.dgvKardex.Cursor = System.Windows.Forms.Cursors.Default
    DataGridViewCellStyle17.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle17.BackColor = System.Drawing.SystemColors.Window
    DataGridViewCellStyle17.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle17.ForeColor = System.Drawing.Color.Black
    DataGridViewCellStyle17.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle17.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle17.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dgvKardex.DefaultCellStyle = DataGridViewCellStyle17
    Me.dgvKardex.Location = New System.Drawing.Point(22, 277)
    Me.dgvKardex.Name = "dgvKardex"
    DataGridViewCellStyle18.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle18.BackColor = System.Drawing.SystemColors.Control
    DataGridViewCellStyle18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    DataGridViewCellStyle18.ForeColor = System.Drawing.SystemColors.WindowText
    DataGridViewCellStyle18.SelectionBackColor = System.Drawing.SystemColors.Highlight
    DataGridViewCellStyle18.SelectionForeColor = System.Drawing.SystemColors.HighlightText
    DataGridViewCellStyle18.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dgvKardex.RowHeadersDefaultCellStyle = DataGridViewCellStyle18
    Me.dgvKardex.RowHeadersVisible = False
    Me.dgvKardex.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.dgvKardex.Size = New System.Drawing.Size(1004, 482)
    Me.dgvKardex.TabIndex = 18
    '
    'num
    '
    Me.num.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    DataGridViewCellStyle19.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.num.DefaultCellStyle = DataGridViewCellStyle19
    Me.num.HeaderText = "#"
    Me.num.Name = "num"
    Me.num.ReadOnly = True
    Me.num.Width = 39
    '
    'nivel
    '
    Me.nivel.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    DataGridViewCellStyle20.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.nivel.DefaultCellStyle = DataGridViewCellStyle20
    Me.nivel.HeaderText = "Nivel"
    Me.nivel.Name = "nivel"
    Me.nivel.ReadOnly = True
    Me.nivel.Width = 59
    '
    'clave
    '
    Me.clave.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    DataGridViewCellStyle21.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.clave.DefaultCellStyle = DataGridViewCellStyle21
    Me.clave.HeaderText = "Clave"
    Me.clave.Name = "clave"
    Me.clave.ReadOnly = True
    Me.clave.Width = 63
    '
    'nombre
    '
    Me.nombre.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    DataGridViewCellStyle25.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle25.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.nombre.DefaultCellStyle = DataGridViewCellStyle25
    Me.nombre.HeaderText = "Nombre"
    Me.nombre.MinimumWidth = 200
    Me.nombre.Name = "nombre"
    Me.nombre.ReadOnly = True
    Me.nombre.Width = 200
    '
    'calificacion
    '
    Me.calificacion.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.calificacion.DefaultCellStyle = DataGridViewCellStyle23
    Me.calificacion.HeaderText = "Calificación"
    Me.calificacion.Name = "calificacion"
    Me.calificacion.ReadOnly = True
    Me.calificacion.Width = 96
    '
    'oportunidad
    '
    Me.oportunidad.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    DataGridViewCellStyle22.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.oportunidad.DefaultCellStyle = DataGridViewCellStyle22
    Me.oportunidad.HeaderText = "Oportunidad"
    Me.oportunidad.Name = "oportunidad"
    Me.oportunidad.ReadOnly = True
    '
    'tipoExamen
    '
    Me.tipoExamen.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
    DataGridViewCellStyle24.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
    Me.tipoExamen.DefaultCellStyle = DataGridViewCellStyle24
    Me.tipoExamen.HeaderText = "Exámen"
    Me.tipoExamen.Name = "tipoExamen"
    Me.tipoExamen.ReadOnly = True
    Me.tipoExamen.Width = 77
    '
    'materiaRevalidacion
    '
    Me.materiaRevalidacion.Width = 400
    DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
    DataGridViewCellStyle15.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
    DataGridViewCellStyle15.SelectionBackColor = System.Drawing.Color.Silver
    DataGridViewCellStyle15.SelectionForeColor = System.Drawing.Color.Black
    DataGridViewCellStyle15.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
    Me.materiaRevalidacion.DefaultCellStyle = DataGridViewCellStyle15
    Me.materiaRevalidacion.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
    Me.materiaRevalidacion.DropDownWidth = 3
    Me.materiaRevalidacion.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.materiaRevalidacion.HeaderText = "Revalidación"
    Me.materiaRevalidacion.MinimumWidth = 200
    Me.materiaRevalidacion.Name = "materiaRevalidacion"
    '
    'seleccionada
    '
    Me.seleccionada.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
    Me.seleccionada.HeaderText = "Seleccionar"
    Me.seleccionada.Name = "seleccionada"
    Me.seleccionada.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
    Me.seleccionada.Width = 78
    '
    'cbxPlanes
    '
    Me.cbxPlanes.BackColor = System.Drawing.Color.White
    Me.cbxPlanes.DisplayMember = "clave_carrera"
    Me.cbxPlanes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxPlanes.Enabled = False
    Me.cbxPlanes.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.cbxPlanes.ForeColor = System.Drawing.Color.Black
    Me.cbxPlanes.FormattingEnabled = True
    Me.cbxPlanes.Location = New System.Drawing.Point(141, 69)
    Me.cbxPlanes.Name = "cbxPlanes"
    Me.cbxPlanes.Size = New System.Drawing.Size(137, 25)
    Me.cbxPlanes.TabIndex = 0
    '
    'btnMatAprobadas
    '
    Me.btnMatAprobadas.BackColor = System.Drawing.Color.White
    Me.btnMatAprobadas.Enabled = False
    Me.btnMatAprobadas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnMatAprobadas.Font = New System.Drawing.Font("Arial", 10.0!)
    Me.btnMatAprobadas.ForeColor = System.Drawing.Color.Black
    Me.btnMatAprobadas.Location = New System.Drawing.Point(744, 241)
    Me.btnMatAprobadas.Name = "btnMatAprobadas"
    Me.btnMatAprobadas.Size = New System.Drawing.Size(135, 30)
    Me.btnMatAprobadas.TabIndex = 4
    Me.btnMatAprobadas.Text = "Solo aprobadas"
    Me.btnMatAprobadas.UseVisualStyleBackColor = False
    '
    'Label12
    '
    Me.Label12.AutoSize = True
    Me.Label12.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label12.ForeColor = System.Drawing.Color.Blue
    Me.Label12.Location = New System.Drawing.Point(20, 103)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(100, 18)
    Me.Label12.TabIndex = 0
    Me.Label12.Text = "Autorización:"
    Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lab_carrera
    '
    Me.lab_carrera.AutoSize = True
    Me.lab_carrera.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.lab_carrera.ForeColor = System.Drawing.Color.Blue
    Me.lab_carrera.Location = New System.Drawing.Point(20, 40)
    Me.lab_carrera.Name = "lab_carrera"
    Me.lab_carrera.Size = New System.Drawing.Size(113, 18)
    Me.lab_carrera.TabIndex = 0
    Me.lab_carrera.Text = "Nueva carrera:"
    Me.lab_carrera.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'cbxCarreras
    '
    Me.cbxCarreras.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
    Me.cbxCarreras.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.cbxCarreras.BackColor = System.Drawing.Color.White
    Me.cbxCarreras.DisplayMember = "clave_carrera"
    Me.cbxCarreras.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxCarreras.Enabled = False
    Me.cbxCarreras.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.cbxCarreras.ForeColor = System.Drawing.Color.Black
    Me.cbxCarreras.FormattingEnabled = True
    Me.cbxCarreras.Location = New System.Drawing.Point(142, 37)
    Me.cbxCarreras.Name = "cbxCarreras"
    Me.cbxCarreras.Size = New System.Drawing.Size(359, 25)
    Me.cbxCarreras.TabIndex = 2
    '
    'btnSolicitudes
    '
    Me.btnSolicitudes.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.btnSolicitudes.BackColor = System.Drawing.Color.White
    Me.btnSolicitudes.Enabled = False
    Me.btnSolicitudes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSolicitudes.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnSolicitudes.ForeColor = System.Drawing.Color.Blue
    Me.btnSolicitudes.Location = New System.Drawing.Point(329, 765)
    Me.btnSolicitudes.Name = "btnSolicitudes"
    Me.btnSolicitudes.Size = New System.Drawing.Size(392, 30)
    Me.btnSolicitudes.TabIndex = 26
    Me.btnSolicitudes.Text = "Guardar"
    Me.btnSolicitudes.UseVisualStyleBackColor = False
    '
    'lbTitulo
    '
    Me.lbTitulo.AutoSize = True
    Me.lbTitulo.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
    Me.lbTitulo.Font = New System.Drawing.Font("Arial", 13.0!, System.Drawing.FontStyle.Bold)
    Me.lbTitulo.ForeColor = System.Drawing.Color.Black
    Me.lbTitulo.Location = New System.Drawing.Point(18, 20)
    Me.lbTitulo.Name = "lbTitulo"
    Me.lbTitulo.Size = New System.Drawing.Size(208, 21)
    Me.lbTitulo.TabIndex = 19
    Me.lbTitulo.Text = "CAMBIO DE CARRERA"
    Me.lbTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'btnAplicar
    '
    Me.btnAplicar.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.btnAplicar.BackColor = System.Drawing.Color.White
    Me.btnAplicar.Enabled = False
    Me.btnAplicar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnAplicar.Font = New System.Drawing.Font("Arial", 10.0!)
    Me.btnAplicar.ForeColor = System.Drawing.Color.Green
    Me.btnAplicar.Location = New System.Drawing.Point(856, 765)
    Me.btnAplicar.Name = "btnAplicar"
    Me.btnAplicar.Size = New System.Drawing.Size(170, 30)
    Me.btnAplicar.TabIndex = 25
    Me.btnAplicar.Text = "Procesar"
    Me.btnAplicar.UseVisualStyleBackColor = False
    '
    'btnImprimir
    '
    Me.btnImprimir.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.btnImprimir.BackColor = System.Drawing.Color.White
    Me.btnImprimir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnImprimir.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btnImprimir.ForeColor = System.Drawing.Color.Black
    Me.btnImprimir.Location = New System.Drawing.Point(22, 765)
    Me.btnImprimir.Name = "btnImprimir"
    Me.btnImprimir.Size = New System.Drawing.Size(170, 30)
    Me.btnImprimir.TabIndex = 14
    Me.btnImprimir.Text = "Imprimir"
    Me.btnImprimir.UseVisualStyleBackColor = False
    '
    'btnMatTodas
    '
    Me.btnMatTodas.BackColor = System.Drawing.Color.White
    Me.btnMatTodas.Enabled = False
    Me.btnMatTodas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnMatTodas.Font = New System.Drawing.Font("Arial", 10.0!)
    Me.btnMatTodas.ForeColor = System.Drawing.Color.Black
    Me.btnMatTodas.Location = New System.Drawing.Point(891, 241)
    Me.btnMatTodas.Name = "btnMatTodas"
    Me.btnMatTodas.Size = New System.Drawing.Size(135, 30)
    Me.btnMatTodas.TabIndex = 31
    Me.btnMatTodas.Text = "Todas"
    Me.btnMatTodas.UseVisualStyleBackColor = False
    '
    'Label11
    '
    Me.Label11.AutoSize = True
    Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
    Me.Label11.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.Label11.ForeColor = System.Drawing.Color.OrangeRed
    Me.Label11.Location = New System.Drawing.Point(19, 248)
    Me.Label11.Name = "Label11"
    Me.Label11.Size = New System.Drawing.Size(556, 16)
    Me.Label11.TabIndex = 0
    Me.Label11.Text = "Elija la opción de revalidación y marque la casilla en la columna ""Seleccionar""."
    '
    'btnCargarMaterias
    '
    Me.btnCargarMaterias.BackColor = System.Drawing.Color.White
    Me.btnCargarMaterias.Enabled = False
    Me.btnCargarMaterias.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnCargarMaterias.Font = New System.Drawing.Font("Arial", 10.0!)
    Me.btnCargarMaterias.ForeColor = System.Drawing.Color.Blue
    Me.btnCargarMaterias.Location = New System.Drawing.Point(21, 134)
    Me.btnCargarMaterias.Name = "btnCargarMaterias"
    Me.btnCargarMaterias.Size = New System.Drawing.Size(478, 30)
    Me.btnCargarMaterias.TabIndex = 34
    Me.btnCargarMaterias.Text = "Cargar materias"
    Me.btnCargarMaterias.UseVisualStyleBackColor = False
    '
    'gbxAlumno
    '
    Me.gbxAlumno.BackColor = System.Drawing.Color.Transparent
    Me.gbxAlumno.Controls.Add(Me.lbGeneracionActual)
    Me.gbxAlumno.Controls.Add(Me.lbPlanActual)
    Me.gbxAlumno.Controls.Add(Me.Label5)
    Me.gbxAlumno.Controls.Add(Me.pbxFotografia)
    Me.gbxAlumno.Controls.Add(Me.lbNombre)
    Me.gbxAlumno.Controls.Add(Me.lbCarreraActual)
    Me.gbxAlumno.Controls.Add(Me.Label7)
    Me.gbxAlumno.Controls.Add(Me.Label4)
    Me.gbxAlumno.Controls.Add(Me.Label2)
    Me.gbxAlumno.Controls.Add(Me.tbxClaveUnica)
    Me.gbxAlumno.Controls.Add(Me.lbBuscarAlumno)
    Me.gbxAlumno.Controls.Add(Me.Label13)
    Me.gbxAlumno.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.gbxAlumno.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(117, Byte), Integer))
    Me.gbxAlumno.Location = New System.Drawing.Point(20, 51)
    Me.gbxAlumno.Name = "gbxAlumno"
    Me.gbxAlumno.Size = New System.Drawing.Size(501, 175)
    Me.gbxAlumno.TabIndex = 23
    Me.gbxAlumno.TabStop = False
    '
    'lbGeneracionActual
    '
    Me.lbGeneracionActual.BackColor = System.Drawing.Color.White
    Me.lbGeneracionActual.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lbGeneracionActual.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.lbGeneracionActual.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer))
    Me.lbGeneracionActual.Location = New System.Drawing.Point(414, 140)
    Me.lbGeneracionActual.Name = "lbGeneracionActual"
    Me.lbGeneracionActual.Size = New System.Drawing.Size(76, 23)
    Me.lbGeneracionActual.TabIndex = 1
    Me.lbGeneracionActual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'lbPlanActual
    '
    Me.lbPlanActual.BackColor = System.Drawing.Color.White
    Me.lbPlanActual.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lbPlanActual.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.lbPlanActual.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer))
    Me.lbPlanActual.Location = New System.Drawing.Point(237, 140)
    Me.lbPlanActual.Name = "lbPlanActual"
    Me.lbPlanActual.Size = New System.Drawing.Size(75, 23)
    Me.lbPlanActual.TabIndex = 1
    Me.lbPlanActual.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label5
    '
    Me.Label5.AutoSize = True
    Me.Label5.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(117, Byte), Integer))
    Me.Label5.Location = New System.Drawing.Point(137, 53)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(68, 18)
    Me.Label5.TabIndex = 1
    Me.Label5.Text = "Nombre:"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
    '
    'pbxFotografia
    '
    Me.pbxFotografia.BackColor = System.Drawing.Color.White
    Me.pbxFotografia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.pbxFotografia.Location = New System.Drawing.Point(1, 8)
    Me.pbxFotografia.Name = "pbxFotografia"
    Me.pbxFotografia.Size = New System.Drawing.Size(120, 156)
    Me.pbxFotografia.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    Me.pbxFotografia.TabIndex = 2
    Me.pbxFotografia.TabStop = False
    '
    'lbNombre
    '
    Me.lbNombre.BackColor = System.Drawing.Color.White
    Me.lbNombre.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lbNombre.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.lbNombre.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer))
    Me.lbNombre.Location = New System.Drawing.Point(237, 39)
    Me.lbNombre.Name = "lbNombre"
    Me.lbNombre.Size = New System.Drawing.Size(253, 42)
    Me.lbNombre.TabIndex = 0
    Me.lbNombre.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'lbCarreraActual
    '
    Me.lbCarreraActual.BackColor = System.Drawing.Color.White
    Me.lbCarreraActual.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.lbCarreraActual.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.lbCarreraActual.ForeColor = System.Drawing.Color.FromArgb(CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer), CType(CType(43, Byte), Integer))
    Me.lbCarreraActual.Location = New System.Drawing.Point(237, 90)
    Me.lbCarreraActual.Name = "lbCarreraActual"
    Me.lbCarreraActual.Size = New System.Drawing.Size(253, 42)
    Me.lbCarreraActual.TabIndex = 1
    Me.lbCarreraActual.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label7
    '
    Me.Label7.AutoSize = True
    Me.Label7.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(117, Byte), Integer))
    Me.Label7.Location = New System.Drawing.Point(139, 143)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(43, 18)
    Me.Label7.TabIndex = 1
    Me.Label7.Text = "Plan:"
    '
    'Label4
    '
    Me.Label4.AutoSize = True
    Me.Label4.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(117, Byte), Integer))
    Me.Label4.Location = New System.Drawing.Point(139, 98)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(66, 18)
    Me.Label4.TabIndex = 1
    Me.Label4.Text = "Carrera:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(114, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(117, Byte), Integer))
    Me.Label2.Location = New System.Drawing.Point(319, 143)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(95, 18)
    Me.Label2.TabIndex = 1
    Me.Label2.Text = "Generación:"
    '
    'tbxClaveUnica
    '
    Me.tbxClaveUnica.BackColor = System.Drawing.Color.White
    Me.tbxClaveUnica.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.tbxClaveUnica.ForeColor = System.Drawing.Color.Black
    Me.tbxClaveUnica.Location = New System.Drawing.Point(236, 6)
    Me.tbxClaveUnica.MaxLength = 7
    Me.tbxClaveUnica.Name = "tbxClaveUnica"
    Me.tbxClaveUnica.Size = New System.Drawing.Size(86, 24)
    Me.tbxClaveUnica.TabIndex = 1
    Me.tbxClaveUnica.WordWrap = False
    '
    'lbBuscarAlumno
    '
    Me.lbBuscarAlumno.AutoSize = True
    Me.lbBuscarAlumno.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lbBuscarAlumno.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Underline)
    Me.lbBuscarAlumno.ForeColor = System.Drawing.Color.Blue
    Me.lbBuscarAlumno.Location = New System.Drawing.Point(328, 10)
    Me.lbBuscarAlumno.Name = "lbBuscarAlumno"
    Me.lbBuscarAlumno.Size = New System.Drawing.Size(162, 15)
    Me.lbBuscarAlumno.TabIndex = 23
    Me.lbBuscarAlumno.Text = "más opciones de búsqueda"
    '
    'Label13
    '
    Me.Label13.AutoSize = True
    Me.Label13.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label13.ForeColor = System.Drawing.Color.Blue
    Me.Label13.Location = New System.Drawing.Point(139, 9)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(95, 18)
    Me.Label13.TabIndex = 25
    Me.Label13.Text = "Clave única:"
    '
    'gbxSolicitud
    '
    Me.gbxSolicitud.Controls.Add(Me.cbxCiclosEscolares)
    Me.gbxSolicitud.Controls.Add(Me.Label1)
    Me.gbxSolicitud.Controls.Add(Me.lab_carrera)
    Me.gbxSolicitud.Controls.Add(Me.btnCargarMaterias)
    Me.gbxSolicitud.Controls.Add(Me.cbxProfesores)
    Me.gbxSolicitud.Controls.Add(Me.cbxPlanes)
    Me.gbxSolicitud.Controls.Add(Me.cbxCarreras)
    Me.gbxSolicitud.Controls.Add(Me.Label12)
    Me.gbxSolicitud.Controls.Add(Me.Label6)
    Me.gbxSolicitud.Location = New System.Drawing.Point(527, 51)
    Me.gbxSolicitud.Name = "gbxSolicitud"
    Me.gbxSolicitud.Size = New System.Drawing.Size(501, 175)
    Me.gbxSolicitud.TabIndex = 35
    Me.gbxSolicitud.TabStop = False
    '
    'cbxCiclosEscolares
    '
    Me.cbxCiclosEscolares.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
    Me.cbxCiclosEscolares.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.cbxCiclosEscolares.BackColor = System.Drawing.Color.White
    Me.cbxCiclosEscolares.DisplayMember = "clave_carrera"
    Me.cbxCiclosEscolares.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cbxCiclosEscolares.Enabled = False
    Me.cbxCiclosEscolares.Font = New System.Drawing.Font("Arial", 11.0!)
    Me.cbxCiclosEscolares.ForeColor = System.Drawing.Color.Black
    Me.cbxCiclosEscolares.FormattingEnabled = True
    Me.cbxCiclosEscolares.Location = New System.Drawing.Point(141, 6)
    Me.cbxCiclosEscolares.Name = "cbxCiclosEscolares"
    Me.cbxCiclosEscolares.Size = New System.Drawing.Size(137, 25)
    Me.cbxCiclosEscolares.TabIndex = 36
    '
    'Label1
    '
    Me.Label1.AutoSize = True
    Me.Label1.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold)
    Me.Label1.ForeColor = System.Drawing.Color.Blue
    Me.Label1.Location = New System.Drawing.Point(20, 9)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(104, 18)
    Me.Label1.TabIndex = 35
    Me.Label1.Text = "Ciclo escolar:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    '
    'FCambioCarreraPlan
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoScroll = True
    Me.AutoScrollMargin = New System.Drawing.Size(10, 10)
    Me.AutoScrollMinSize = New System.Drawing.Size(10, 10)
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
    Me.ClientSize = New System.Drawing.Size(1050, 819)
    Me.Controls.Add(Me.gbxSolicitud)
    Me.Controls.Add(Me.btnSolicitudes)
    Me.Controls.Add(Me.btnAplicar)
    Me.Controls.Add(Me.btnImprimir)
    Me.Controls.Add(Me.btnMatTodas)
    Me.Controls.Add(Me.btnMatAprobadas)
    Me.Controls.Add(Me.lbTitulo)
    Me.Controls.Add(Me.dgvKardex)
    Me.Controls.Add(Me.Label11)
    Me.Controls.Add(Me.gbxAlumno)
    Me.ForeColor = System.Drawing.Color.Black
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.KeyPreview = True
    Me.MaximizeBox = False
    Me.MaximumSize = New System.Drawing.Size(1066, 858)
    Me.MinimumSize = New System.Drawing.Size(1066, 858)
    Me.Name = "FCambioCarreraPlan"
    Me.ShowIcon = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.TopMost = True
    CType(Me.dgvKardex, System.ComponentModel.ISupportInitialize).EndInit()
    Me.gbxAlumno.ResumeLayout(False)
    Me.gbxAlumno.PerformLayout()
    CType(Me.pbxFotografia, System.ComponentModel.ISupportInitialize).EndInit()
    Me.gbxSolicitud.ResumeLayout(False)
    Me.gbxSolicitud.PerformLayout()
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents cbxProfesores As System.Windows.Forms.ComboBox
  Friend WithEvents Label6 As System.Windows.Forms.Label
  Friend WithEvents dgvKardex As System.Windows.Forms.DataGridView
  Friend WithEvents MateriasxPlanEstudio_TodoBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents cbxPlanes As System.Windows.Forms.ComboBox
  Friend WithEvents MateriasxPlanEstudioBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents btnMatAprobadas As System.Windows.Forms.Button
  Friend WithEvents AlumnosBindingSource As System.Windows.Forms.BindingSource
  Friend WithEvents Label12 As System.Windows.Forms.Label
  Friend WithEvents lab_carrera As System.Windows.Forms.Label
  Friend WithEvents cbxCarreras As System.Windows.Forms.ComboBox
  Friend WithEvents btnSolicitudes As System.Windows.Forms.Button
  Friend WithEvents lbTitulo As System.Windows.Forms.Label
  Friend WithEvents btnAplicar As System.Windows.Forms.Button
  Friend WithEvents btnImprimir As System.Windows.Forms.Button
  Friend WithEvents btnMatTodas As System.Windows.Forms.Button
  Friend WithEvents Label11 As System.Windows.Forms.Label
  Friend WithEvents btnCargarMaterias As System.Windows.Forms.Button
  Friend WithEvents gbxAlumno As System.Windows.Forms.GroupBox
  Friend WithEvents lbGeneracionActual As System.Windows.Forms.Label
  Friend WithEvents lbPlanActual As System.Windows.Forms.Label
  Friend WithEvents Label5 As System.Windows.Forms.Label
  Friend WithEvents pbxFotografia As System.Windows.Forms.PictureBox
  Friend WithEvents lbNombre As System.Windows.Forms.Label
  Friend WithEvents lbCarreraActual As System.Windows.Forms.Label
  Friend WithEvents Label7 As System.Windows.Forms.Label
  Friend WithEvents Label4 As System.Windows.Forms.Label
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents tbxClaveUnica As System.Windows.Forms.TextBox
  Friend WithEvents lbBuscarAlumno As System.Windows.Forms.Label
  Friend WithEvents Label13 As System.Windows.Forms.Label
  Friend WithEvents gbxSolicitud As System.Windows.Forms.GroupBox
  Friend WithEvents num As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents nivel As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents clave As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents nombre As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents calificacion As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents oportunidad As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents tipoExamen As System.Windows.Forms.DataGridViewTextBoxColumn
  Friend WithEvents materiaRevalidacion As System.Windows.Forms.DataGridViewComboBoxColumn
  Friend WithEvents seleccionada As System.Windows.Forms.DataGridViewCheckBoxColumn
  Friend WithEvents cbxCiclosEscolares As System.Windows.Forms.ComboBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
