''' <summary>
''' Summary of eaFormsCE
''' </summary>
Class NamespaceDoc

End Class
