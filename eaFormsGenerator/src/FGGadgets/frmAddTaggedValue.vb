' Dialog that adds a tagged value to one element, using the repository and element handed to the
' second constructor. The Save handler passes the typed name and value to a helper, sets
' DialogResult to OK only when it reports success, and logs failures or exceptions.
Imports System.Windows.Forms
Imports EA

Namespace FGGadgets
Friend Class frmAddTaggedValue

    Dim myRepository As Repository = Nothing
    Dim myElement As Element = Nothing


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbType.SelectedIndexChanged
        Try
        Catch ex As Exception

        End Try
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Stores the repository and element that Save later writes to; the parameterless constructor
    ''' leaves both Nothing.
    ''' </summary>
    Public Sub New(ByVal myLocalFormGeneratorRepository As Repository, ByVal pElement As Element)

        ' This call is required by the designer.
        InitializeComponent()
        myRepository = myLocalFormGeneratorRepository
        myElement = pElement

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click
        Me.Close()
    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
        Try
            If Not VelriNex.xeaObject.xeaElementTaggedValues.setElementTaggedValue(myRepository, myElement, tbName.Text, tbValue.Text, True, False) Then
                PririLia.xeaLogger.reportApplicationError("Failed to created tagged value" & tbName.Text, "")
            Else
                Me.DialogResult = DialogResult.OK
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("frm Add Tagged Value Save exception", ex.ToString)
        End Try
        ' Closing runs on every path, so a caller checking DialogResult sees OK only after a
        ' successful write.
        Me.Close()
    End Sub
End Class
End Namespace
