''' <summary>
''' The root namespace for the EA - VelriNex component
''' </summary>
Class NamespaceDoc

End Class
