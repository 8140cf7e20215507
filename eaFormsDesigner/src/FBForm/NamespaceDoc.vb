' Declares an empty, assembly-only NamespaceDoc class inside FBForm, holding no members.
Namespace FBForm
Friend Class NamespaceDoc

End Class
End Namespace
