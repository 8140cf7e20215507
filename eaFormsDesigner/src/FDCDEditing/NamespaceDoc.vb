' Declares an empty, assembly-only NamespaceDoc class inside FDCDEditing, holding no members.
Namespace FDCDEditing
Friend Class NamespaceDoc

End Class
End Namespace
