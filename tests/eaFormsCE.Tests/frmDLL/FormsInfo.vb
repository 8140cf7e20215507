' A user-provided forms library for the tests: one form for Class elements with stereotype "special".
Public Class FormsInfo
    Public info As New List(Of VelriNex.UserProvidedFormType) From {
        New VelriNex.UserProvidedFormType(VelriNex.xeaObject.xeaObjectType.Element, "frmDLL.SpecialForm", "Class", "special")}
End Class

Public Class SpecialForm
    Inherits Form
    Public Sub New(repository As EA.Repository, item As Object)
        Text = "User form for " & item.Name
    End Sub
End Class
