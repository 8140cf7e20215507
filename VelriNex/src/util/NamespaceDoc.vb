Namespace util
''' <summary>
''' The util namespace provides xml reading utility functions
''' </summary>
Class NamespaceDoc

End Class
End Namespace
