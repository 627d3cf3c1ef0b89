Imports System.Windows.Forms
Imports Cambios_Carreras

''' <summary>
''' Does the host program's part: opens the change screen with the arguments connection string,
''' facultad, proceso (carrera or plan), grupo, usuario and carreraCoordinador, in that order. Missing
''' ones default to the stand-in database, faculty 15 and a career change by a records-office user.
''' </summary>
Module Program

    <STAThread>
    Sub Main(args As String())
        Dim argumento = Function(i As Integer, porDefecto As String) If(args.Length > i, args(i), porDefecto)
        Dim proceso = If(argumento(2, "carrera") = "plan", TIPO_CAMBIO.plan, TIPO_CAMBIO.carrera)

        Application.EnableVisualStyles()
        Application.Run(New FCambioCarreraPlan(argumento(0, "Host=127.0.0.1;Port=55432;Database=escolar;Username=postgres"),
                                               argumento(1, "15"), proceso, argumento(3, "supervisoresescolarvisual"),
                                               argumento(4, "escolar"), argumento(5, "")))
    End Sub

End Module
