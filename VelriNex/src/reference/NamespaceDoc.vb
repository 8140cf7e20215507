Namespace reference
''' <summary>
''' Competency xeaObject model for EA API
''' </summary>
''' <remarks>Wraps EA API for element, attribute, connector, method and package for easy API use</remarks>
Class NamespaceDoc

End Class
End Namespace
