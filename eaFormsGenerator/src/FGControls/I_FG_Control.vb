Namespace FGControls
    ''' <summary>
    ''' What FG_Panel asks of every control it builds: save (UpdateElement), refresh, dispose, and,
    ''' when a save fails, whether a mandatory field was left empty and the name to list it under.
    ''' MandatoryNotEntered comes from the library's I_CD.
    ''' </summary>
    Friend Interface I_FG_Control
        Inherits eaFormslibrary.Interfaces.I_CD
        Property Name As String
        Sub RefreshControl()
        Sub dispose()
        Function UpdateElement() As Boolean
    End Interface
End Namespace
