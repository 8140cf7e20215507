Namespace Systemcheck
    ''' <summary>
    ''' Summary of eaFormsCE.Systemcheck
    ''' </summary>
    Class NamespaceDoc

    End Class
End Namespace
