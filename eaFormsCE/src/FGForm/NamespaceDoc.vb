Namespace FGForm
    ''' <summary>
    ''' Summary of eaFormsCE.FGForm
    ''' </summary>
    Class NamespaceDoc

    End Class
End Namespace
