' Declares an empty, assembly-only NamespaceDoc class inside FM, holding no members.
Namespace FM
Friend Class NamespaceDoc

End Class
End Namespace
