Namespace EAUtil
''' <summary>
''' The Util namespace provides ea API/SQL utility functions
''' </summary>
Class NamespaceDoc

End Class
End Namespace
