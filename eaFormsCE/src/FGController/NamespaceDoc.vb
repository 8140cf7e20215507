Namespace FGController
    ''' <summary>
    ''' Summary of eaFormsCE.FGController
    ''' </summary>
    Class NamespaceDoc

    End Class
End Namespace
