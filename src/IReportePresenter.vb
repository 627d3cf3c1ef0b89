''' <summary>
''' Presenter with a single entry point that matches IReporteView's LoadReporte event.
''' </summary>
Public Interface IReportePresenter
    Sub LoadReporte()

End Interface
