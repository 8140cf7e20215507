Namespace eaFormsDialogs
    ''' <summary>
    ''' Summary of eaFormsCE.eaFormsDialogs
    ''' </summary>
    Class NamespaceDoc

    End Class
End Namespace
