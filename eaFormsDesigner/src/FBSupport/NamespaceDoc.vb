' Declares an empty, assembly-only NamespaceDoc class inside FBSupport, holding no members.
Namespace FBSupport
Friend Class NamespaceDoc

End Class
End Namespace
