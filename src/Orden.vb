''' <summary>
''' Holds the models for a request to change or revalidate a student's courses: each
''' SolicitudMateria pairs a transcript course with the course it would be revalidated as, and
''' SolicitudCambio owns the list of these for one request. Orden holds the grid's sort column,
''' direction and filter, and SolicitudCambio.GetListadoSolicitudesFiltrado reads it to return a
''' filtered, sorted copy of that list. UsuarioModifica turns the user's group name into a role
''' letter. TipoExamen and ProfesorAutoriza are small value holders. The Friend DTO classes tag each
''' property with a MapFromAttribute source name.
''' </summary>
Public Class SolicitudMateria

    ''' <summary>
    ''' Information about the original course.
    ''' </summary>
    Public ReadOnly Property MateriaKardex As MateriaKardex

    ''' <summary>
    ''' Information about the course the student will take.
    ''' </summary>
    Public Property MateriaRevalidacion As Materia
        Get
            Return _materiaRevalidacion
        End Get
        Set(value As Materia)
            _materiaRevalidacion = value
            ' Keeps the selected key in step with the assigned course, so the value must not be
            ' Nothing. ClaveMateriaSeleccionada can still be set on its own afterwards and then
            ' differ from MateriaRevalidacion.Clave.
            ClaveMateriaSeleccionada = _materiaRevalidacion.Clave
        End Set
    End Property

    'seleccionada para cambio de TODO
    Public Property Seleccionada As Boolean

    ''' <summary>
    ''' Starts as the revalidation course's Clave in every constructor and is updated whenever
    ''' MateriaRevalidacion is assigned.
    ''' </summary>
    Public Property ClaveMateriaSeleccionada As Integer

#Region "Vars"

    Private Property _materiaRevalidacion As Materia

#End Region

#Region "Properties"

    ''' <summary>
    ''' These read-only values forward to MateriaKardex and are the sort keys
    ''' GetListadoSolicitudesFiltrado picks from.
    ''' </summary>
    Public ReadOnly Property Nivel As Short
        Get
            Return MateriaKardex.Nivel
        End Get
    End Property

    Public ReadOnly Property Clave As Integer
        Get
            Return MateriaKardex.Clave
        End Get
    End Property

    Public ReadOnly Property Nombre As String
        Get
            Return MateriaKardex.Nombre
        End Get
    End Property

    Public ReadOnly Property Calificacion As String
        Get
            Return MateriaKardex.Calificacion
        End Get
    End Property

    Public ReadOnly Property Oportunidad As Short
        Get
            Return MateriaKardex.Oportunidad
        End Get
    End Property

    Public ReadOnly Property TipoExamen() As TipoExamen
        Get
            Return MateriaKardex.TipoExamen
        End Get
    End Property

#End Region

#Region "Constructors"

    Public Sub New()
        _MateriaKardex = New MateriaKardex
        _materiaRevalidacion = New Materia
        ClaveMateriaSeleccionada = _materiaRevalidacion.Clave
        Seleccionada = False
    End Sub

    Public Sub New(ByVal materiaKardex As MateriaKardex)
        _MateriaKardex = materiaKardex
        _materiaRevalidacion = New Materia
        ClaveMateriaSeleccionada = _materiaRevalidacion.Clave
        Seleccionada = False
    End Sub

    ''' <summary>
    ''' materiaRevalidacion must not be Nothing, because its Clave is read right away.
    ''' </summary>
    Public Sub New(ByVal materiaKardex As MateriaKardex, ByVal materiaRevalidacion As Materia, ByVal seleccionada As Boolean)
        _MateriaKardex = materiaKardex
        _materiaRevalidacion = materiaRevalidacion
        ClaveMateriaSeleccionada = _materiaRevalidacion.Clave
        Me.Seleccionada = seleccionada
    End Sub

#End Region


End Class

Public Class ProfesorAutoriza
    Inherits Profesor

    ''' <summary>
    ''' Left as an empty string by the parameterless constructor.
    ''' </summary>
    Public ReadOnly ClaveCarrera As String

    Public Sub New()
        ClaveCarrera = String.Empty
    End Sub


    Public Sub New(ByVal rpe As Long, ByVal nombre As String, descripcion As String, claveCarrera As String)
        MyBase.New(rpe, nombre, descripcion)
        Me.ClaveCarrera = claveCarrera
    End Sub
End Class

Public Class SolicitudCambio

    ''' <summary>
    ''' Setters are Friend, so code outside the assembly can read the request state but not change
    ''' it.
    ''' </summary>
    Public Property RpeAutoriza As Long
        Get
            Return _rpeAutoriza
        End Get
        Friend Set(value As Long)
            _rpeAutoriza = value
        End Set
    End Property

    Public Property TipoCambio As enumeradores.TIPO_CAMBIO
        Get
            Return _tipoCambio
        End Get
        Friend Set(value As enumeradores.TIPO_CAMBIO)
            _tipoCambio = value
        End Set
    End Property

    Public Property Guardado As Boolean
        Get
            Return _guardado
        End Get
        Friend Set(value As Boolean)
            _guardado = value
        End Set
    End Property

    Public Property InformacionPlan As InformacionPlan
        Get
            Return _informacionPlan
        End Get
        Friend Set(value As InformacionPlan)
            _informacionPlan = value
        End Set
    End Property

    Public Property LSolicitudesMaterias As List(Of SolicitudMateria)
        Get
            Return _lSolicitudesMaterias
        End Get
        Friend Set(value As List(Of SolicitudMateria))
            _lSolicitudesMaterias = value
        End Set
    End Property

#Region "vars"

    ''' <summary>
    ''' -1 is the starting value, and Reset and ResetRpeAutoriza put it back.
    ''' </summary>
    Private _rpeAutoriza As Long
    Private _tipoCambio As enumeradores.TIPO_CAMBIO
    Private _guardado As Boolean
    Private _informacionPlan As InformacionPlan
    Private _lSolicitudesMaterias As List(Of SolicitudMateria)

#End Region

#Region "Properties"

    ''' <summary>
    ''' Builds a new list on every call. Adding or removing items in it does not touch the stored
    ''' list, but the items are the same objects.
    ''' </summary>
    Public ReadOnly Property LSolicitudesMateriasMarcadas() As List(Of SolicitudMateria)
        Get
            Return _lSolicitudesMaterias.Where(Function(s) s.Seleccionada).ToList
        End Get
    End Property

    ''' <summary>
    ''' Regresa las materias aprobadas
    ''' </summary>
    Public ReadOnly Property LSolicitudesMateriasAprobadas As List(Of SolicitudMateria)
        Get
            ' Approval is read from each item's MateriaKardex, not from the SolicitudMateria.
            Return (From s In LSolicitudesMaterias Where s.MateriaKardex.Aprobada Select s).ToList
        End Get
    End Property

#End Region

#Region "Constructor"

    Public Sub New()
        _rpeAutoriza = -1
        _tipoCambio = enumeradores.TIPO_CAMBIO.noAplica
        _guardado = False
        _informacionPlan = New InformacionPlan
        _lSolicitudesMaterias = New List(Of SolicitudMateria)
    End Sub

    Public Sub New(tipoCambio As enumeradores.TIPO_CAMBIO)
        MyBase.New()
        _rpeAutoriza = -1
        _tipoCambio = tipoCambio
        _guardado = False
        _informacionPlan = New InformacionPlan
        _lSolicitudesMaterias = New List(Of SolicitudMateria)
    End Sub

    ''' <summary>
    ''' The course list always starts empty here. Only informacionPlan is taken from the caller, and
    ''' it is stored by reference.
    ''' </summary>
    Public Sub New(ByVal rpeAutoriza As Long,
                   ByVal tipoCambio As enumeradores.TIPO_CAMBIO,
                   ByVal guardado As Boolean,
                   ByVal informacionPlan As InformacionPlan)
        MyBase.New()

        _informacionPlan = informacionPlan
        _lSolicitudesMaterias = New List(Of SolicitudMateria)

        _rpeAutoriza = rpeAutoriza
        _tipoCambio = tipoCambio
        _guardado = guardado
    End Sub

#End Region

#Region "metodos"

    ''' <summary>
    ''' Replaces the plan and the list with new instances. Code that still holds the old list keeps
    ''' its old contents.
    ''' </summary>
    Public Sub Reset(ByVal tipoCambio As enumeradores.TIPO_CAMBIO)
        _tipoCambio = tipoCambio
        _rpeAutoriza = -1
        _guardado = False
        _informacionPlan = New InformacionPlan
        _lSolicitudesMaterias = New List(Of SolicitudMateria)
    End Sub

    Public Sub ResetRpeAutoriza()
        _rpeAutoriza = -1
    End Sub

    ''' <summary>
    ''' Metodo que regresa una lista de solicitudes de acuerdo con el filtro y orden solicitado
    ''' </summary>
    Public Function GetListadoSolicitudesFiltrado(ByVal orden As Orden) As List(Of SolicitudMateria)
        ' The key is boxed as Object, so ordering falls back to the default comparer of the boxed
        ' type. Calificacion sorts as text: grades "9" and "10" ascending give "10" first. Exam
        ' types sort by their Clave, and any unlisted column sorts by the course Clave.
        Dim selector = Function(m As SolicitudMateria) As Object
                           Select Case orden.ColumnaSeleccionada
                               Case enumeradores.ColumnasDGV.Nivel
                                   Return m.Nivel
                               Case enumeradores.ColumnasDGV.Nombre
                                   Return m.Nombre
                               Case enumeradores.ColumnasDGV.Calificacion
                                   Return m.Calificacion
                               Case enumeradores.ColumnasDGV.Oportunidad
                                   Return m.Oportunidad
                               Case enumeradores.ColumnasDGV.TipoExamen
                                   Return m.TipoExamen.Clave
                               Case Else
                                   Return m.Clave
                           End Select
                       End Function
        ' Only the aprobadas filter narrows the list. Any other value uses every stored request.
        Dim lSolicitudes As List(Of SolicitudMateria) = If(orden.Filtro = enumeradores.FILTRO.aprobadas, LSolicitudesMateriasAprobadas, _lSolicitudesMaterias)
        ' OrderBy and OrderByDescending are stable, so equal keys keep list order. Example: levels
        ' 1, 3, 2 with Ascendente False come back as 3, 2, 1. The result is always a new list.
        Return If(orden.Ascendente,
               lSolicitudes.OrderBy(selector).ToList,
               lSolicitudes.OrderByDescending(selector).ToList)
    End Function


#End Region
End Class

Public Class TipoExamen

#Region "Vars"

    Private ReadOnly _Clave As Short
    Private ReadOnly _Nombre As String

#End Region

#Region "Properties"

    Public ReadOnly Property Clave As Short
        Get
            Return _Clave
        End Get
    End Property

    Public ReadOnly Property Nombre() As String
        Get
            Return _Nombre
        End Get
    End Property

#End Region

    Public Sub New()
        ' -1 and an empty name are what an exam type built without arguments reports.
        _Clave = -1
        _Nombre = String.Empty
    End Sub

    Public Sub New(clave As Short, ByVal nombre As String)
        _Clave = clave
        _Nombre = nombre
    End Sub

End Class

''' <summary>
''' Class that contains the information of the user making changes
''' </summary>
Public Class UsuarioModifica

#Region "Variables"

    Private ReadOnly _Nombre As String
    Private ReadOnly _Grupo As String
    ''' <summary>
    ''' Derived once in the constructor: "C", "S" or "O".
    ''' </summary>
    Public ReadOnly Tipo As String
    Public ReadOnly Carrera As String

#End Region

#Region "Properties"

    Public ReadOnly Property Nombre As String
        Get
            Return _Nombre
        End Get
    End Property

    Public ReadOnly Property Grupo As String
        Get
            Return _Grupo
        End Get
    End Property

    Public ReadOnly Property EsCoordinador As Boolean
        Get
            ' Exact, case-sensitive match against the role letter set in the constructor.
            Return (Tipo = "C")
        End Get
    End Property

#End Region

#Region "Constructor"

    Public Sub New()
        _Nombre = "desconocido"
        _Grupo = String.Empty
        ' A user built without arguments gets the "O" role.
        Tipo = "O"
        Carrera = String.Empty
    End Sub

    ''' <summary>
    ''' Constructor de usuario
    ''' </summary>
    ''' <param name="usuario">Nombre del usuario</param>
    Public Sub New(ByVal usuario As String, ByVal grupo As String, ByVal carrera As String)
        ' Group names are compared in lower case, so grupo must not be Nothing. The stored Grupo
        ' is also lower-cased.
        Dim grupoMinusc = grupo.ToLower
        _Nombre = usuario
        _Grupo = grupoMinusc

        ' Example: "Grupo-Computacion" lower-cases to "grupo-computacion" and gets "S".
        ' "Coordinadores-Licenciatura" gets "C". Any other group gets "O".
        Tipo = If(grupoMinusc = "coordinadores-licenciatura", "C", If(grupoMinusc = "supervisoresescolarvisual" OrElse grupoMinusc = "grupo-computacion", "S", "O"))

        ' The career is kept only for the coordinator group. Everyone else gets an empty string,
        ' whatever was passed in.
        Me.Carrera = If(grupoMinusc = "coordinadores-licenciatura", carrera, String.Empty)
    End Sub

#End Region

End Class
    Friend Class AlumnoDTO

#Region "Properties"
        ''' <summary>
        ''' Each attribute gives the source name the property is paired with.
        ''' </summary>
        <MapFromAttribute("clave_unica")> Public Property ClaveUnica As Long
        <MapFromAttribute("nombre_alumno")> Public Property Nombre As String
        <MapFromAttribute("clave_carrera")> Public Property ClaveCarrera As String
        <MapFromAttribute("nombre_carrera")> Public Property NombreCarrera As String
        <MapFromAttribute("clave_plan_estudios")> Public Property ClavePlan As Short
        <MapFromAttribute("generacion")> Public Property Generacion As Short
        <MapFromAttribute("clave_tipo_periodo")> Public Property TipoPeriodo As Short
        <MapFromAttribute("clave_area_especializacion")> Public Property AreaEspecializacion As Short
        <MapFromAttribute("fotografia")> Public Property Fotografia As Byte()
        <MapFromAttribute("sexo")> Public Property Sexo As String
#End Region

    End Class

Friend Class CarreraDTO

#Region "Properties"

        <MapFromAttribute("clave_carrera")> Public Property Clave As String
        <MapFromAttribute("nombre")> Public Property Nombre As String

#End Region


    End Class

Friend Class MateriaNuevoPlanDTO

#Region "Properties"
        ''' <summary>
        ''' Links a course of the original plan, by its key, to the key, name and level of its
        ''' counterpart in the new plan.
        ''' </summary>
        <MapFromAttribute("clave_materia_original")> Public Property ClaveMateriaOriginal As Integer
        <MapFromAttribute("clave_materia_nueva")> Public Property Clave As Integer
        <MapFromAttribute("nombre_materia_nueva")> Public Property Nombre As String
        <MapFromAttribute("nivel_materia_nueva")> Public Property Nivel As Short
#End Region

    End Class

''' <summary>
''' Sort column, direction and filter of the subject grid.
''' </summary>
Public Class Orden

    ''' <summary>
    ''' Starts at the enum's zero value, so choosing that column first switches Ascendente from True
    ''' to False.
    ''' </summary>
    Private _columnaSeleccionada As enumeradores.ColumnasDGV

    ''' <summary>
    ''' Choosing the column already chosen reverses the order; another column sorts ascending.
    ''' </summary>
    Public Property ColumnaSeleccionada As enumeradores.ColumnasDGV
        Get
            Return _columnaSeleccionada
        End Get
        Set(value As enumeradores.ColumnasDGV)
            ' Must run before the field is updated, because it compares against the previous
            ' column. Example: with Nivel ascending, choosing Nivel gives descending, choosing
            ' Nivel again gives ascending, and choosing Nombre gives ascending.
            Ascendente = value <> _columnaSeleccionada OrElse Not Ascendente
            _columnaSeleccionada = value
        End Set
    End Property

    Public Property Ascendente As Boolean = True

    Public Property Filtro As enumeradores.FILTRO = enumeradores.FILTRO.todas

End Class
