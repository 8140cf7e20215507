''' <summary>
''' Declares an empty, assembly-only NamespaceDoc class in the project's root namespace.
''' </summary>
Friend Class NamespaceDoc

End Class
