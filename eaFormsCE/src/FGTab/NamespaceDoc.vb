Namespace FGTab
    ''' <summary>
    ''' Summary of eaFormsCE.FGTab
    ''' </summary>
    Class NamespaceDoc

    End Class
End Namespace
