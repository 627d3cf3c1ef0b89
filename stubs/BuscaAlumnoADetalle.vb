' Stand-in for the in-house student-search dialog BuscaAlumnoADetalle, which can't be had here: a
' name box, a search over Alumnos, the matching students, and a choice that sets clave_obtenida.
Imports SqlHelper

Namespace BuscaAlumnoADetalle

    Public Class FormBuscaAlumnoADetalle
        Inherits Form

        ''' <summary>
        ''' The clave única chosen; empty when the dialog was closed without a choice.
        ''' </summary>
        Public clave_obtenida As String = String.Empty

        Private ReadOnly _consultor As ConsultorSQL
        Private ReadOnly _tbxNombre As New TextBox With {.Dock = DockStyle.Top}
        Private ReadOnly _btnBuscar As New Button With {.Dock = DockStyle.Top, .Text = "Buscar"}
        Private ReadOnly _lbxAlumnos As New ListBox With {.Dock = DockStyle.Fill}
        Private ReadOnly _btnElegir As New Button With {.Dock = DockStyle.Bottom, .Text = "Elegir"}

        Public Sub New(connectionString As String)
            _consultor = New ConsultorSQL(connectionString)
            Text = "Buscar alumno"
            Controls.AddRange({_lbxAlumnos, _btnElegir, _btnBuscar, _tbxNombre})
            AcceptButton = _btnBuscar
            AddHandler _btnBuscar.Click, Sub() Buscar(_tbxNombre.Text)
            AddHandler _btnElegir.Click, Sub() Elegir()
            AddHandler _lbxAlumnos.DoubleClick, Sub() Elegir()
            AddHandler VisibleChanged, Sub() If Visible Then clave_obtenida = String.Empty
        End Sub

        ''' <summary>
        ''' Lists the students whose full name contains nombre, as "clave única - name".
        ''' </summary>
        Public Sub Buscar(nombre As String)
            Dim sql As String = "SELECT clave_unica, apellido_paterno || ' ' || apellido_materno || ' ' || nombre AS nombre
                                 FROM Alumnos
                                 WHERE apellido_paterno || ' ' || apellido_materno || ' ' || nombre ILIKE @patron
                                 ORDER BY 2"
            Dim tabla = _consultor.Ejecutar(sql, False, TipoResultado.DataTable,
                                            New Dictionary(Of String, Object) From {{"@patron", $"%{nombre.Trim()}%"}})
            _lbxAlumnos.Items.Clear()
            For Each fila As DataRow In tabla.Rows
                _lbxAlumnos.Items.Add($"{fila("clave_unica")} - {fila("nombre")}")
            Next
        End Sub

        Private Sub Elegir()
            If _lbxAlumnos.SelectedItem Is Nothing Then Return
            clave_obtenida = _lbxAlumnos.SelectedItem.ToString().Split(" "c)(0)
            Close()
        End Sub
    End Class

End Namespace
