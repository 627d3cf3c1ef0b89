''' <summary>
''' Manages the subject-request list for a career or plan change. GetInfoMaterias loads the requests
''' for the target career and plan. GetDictOpcionesPorMateria groups the new plan's subjects into
''' per-subject options, in the same Integer-keyed dictionary shape the view's
''' LoadOpcionesRevalidacion takes. ChangeSolicitudMarcada and ChangeMateriaRevalidacion receive the
''' caller's request list along with the subject and the chosen key, and both report through a
''' Response.
''' </summary>
Public Interface ISolicitudesMateriasService
    Function GetInfoMaterias(alumno As Alumno, claveCarreraNueva As String, planNuevo As Short, registroPendiente As Boolean) As InfoMateriasResponse


    Function GetDictOpcionesPorMateria(
                        ByVal LSolicitudesMaterias As List(Of SolicitudMateria),
                        ByVal lMateriasOpciones As List(Of MateriaNuevoPlan)
                    ) As OpcionesPorMateriaResponse


    Function ChangeSolicitudMarcada(
                        ByVal lSolicitudesMaterias As List(Of SolicitudMateria),
                        ByVal materiaKardex As MateriaKardex,
                        ByVal claveMateriaSeleccionada As Integer,
                        ByVal seleccionada As Boolean
                    ) As Response


    Function ChangeMateriaRevalidacion(
                        lSolicitudesMaterias As List(Of SolicitudMateria),
                        lMateriasOpciones As List(Of MateriaNuevoPlan),
                        claveMateria As Integer,
                        claveMateriaRevalidacion As Integer
                    ) As Response

End Interface
