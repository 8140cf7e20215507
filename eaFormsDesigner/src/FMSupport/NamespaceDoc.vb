' Declares an empty, assembly-only NamespaceDoc class inside FMSupport, holding no members.
Namespace FMSupport
Friend Class NamespaceDoc

End Class
End Namespace
