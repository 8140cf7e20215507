Namespace MDG
''' <summary>
''' The MDG namespace provides a .jar style inteface for profiles.
''' </summary>
Class NamespaceDoc

End Class
End Namespace
