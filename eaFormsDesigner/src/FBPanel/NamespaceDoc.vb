' Declares an empty, assembly-only NamespaceDoc class inside FBPanel, holding no members.
Namespace FBPanel
Friend Class NamespaceDoc

End Class
End Namespace
