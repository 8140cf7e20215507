Imports System.Windows.Forms
Imports EA

Namespace FGGadgets
Friend Class frmConnTaggedValue
    ' frmConnTaggedValueclass 
    ' Manages the form that allows user to inspect or update a single tagged value from a connection
    Private _TV As ConnectorTag
    Private _Repository As Repository
    Private _Connector As Connector
    Public Sub New(ByRef myLocalFormGeneratorRepository As Repository, ByRef pConnector As Connector, ByRef pTV As ConnectorTag)

        ' Exceptions here are logged and swallowed, so the fields may stay Nothing and Load then
        ' logs its own failure.
        Try

            ' This call is required by the designer.
            InitializeComponent()
            ' Add any initialization after the InitializeComponent() call.
            _TV = pTV
            _Connector = pConnector
            _Repository = myLocalFormGeneratorRepository
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub


    Private Sub frmTaggedValue_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' set the form fields based on the tagged value that is being edited
        Try

            tbName.Text = _TV.Name
            tbValue.Text = _TV.Value

            ' A value of "<memo>" means the real text is held in Notes, so only then is the notes
            ' box filled.
            If _TV.Value = "<memo>" Then
                tbNotes.Text = _TV.Notes
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click

        Me.Close()


    End Sub

    Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click

        Try


            Dim TVValue As String
            TVValue = tbValue.Text
            ' Any notes text replaces the single-line value. For example, value "<memo>" with
            ' notes "long text" saves "long text".
            If Len(tbNotes.Text) > 0 Then 'Replace tagged value with text from notes - if notes are present
                TVValue = tbNotes.Text
            End If

            ' OK is set first so that a false result or an exception can turn it into Cancel.
            DialogResult = Windows.Forms.DialogResult.OK

            ' The tag being edited is written itself, so of two tags with the same name the right
            ' one changes. Values longer than 255 characters go into Notes.
            If Len(TVValue) > 255 Then
                _TV.Value = "<memo>"
                _TV.Notes = TVValue
            Else
                _TV.Value = TVValue
            End If
            If _TV.Update() Then
                _Connector.TaggedValues.Refresh()
            Else
                PririLia.xeaLogger.write("Failed to update tagged value " & _TV.Name & " for element " & _Connector.Name, PririLia.xeaLogger.XEALogLevel.Info, "")
                DialogResult = Windows.Forms.DialogResult.Cancel

            End If

        Catch ex As Exception
            PririLia.xeaLogger.reportException("frm Tagged Value Save exception", ex.ToString)
            DialogResult = Windows.Forms.DialogResult.Cancel
        End Try
        ' The dialog closes whether or not the save succeeded.
        Me.Close()
    End Sub




End Class
End Namespace
