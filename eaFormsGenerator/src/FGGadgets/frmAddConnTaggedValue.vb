' Shows a dialog that adds a tagged value to an EA connector. The two-argument constructor stores
' the repository and connector. The Save handler passes them to setValue with the name and value
' text boxes. The caller gets OK only when that call succeeds, and the form closes whichever way
' Save ends.
Imports eaFormslibrary.eaTaggedValueTypes
Imports eaFormsGenerator.FGGadgets
Imports VelriNex
Imports EA
Imports PririLia
Namespace FGGadgets
Class frmAddConnTaggedValue
  ''' <summary>
  ''' These fields are set only by the two-argument constructor; with the parameterless one they
  ''' stay Nothing and are passed as such on save.
  ''' </summary>
  Dim _Repository As EA.Repository = Nothing
  Dim _Connector As EA.Connector = Nothing

  '----------------------------------------------------------------------
  ' Listener for the type combobox
  '----------------------------------------------------------------------
  Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) Handles cbType.SelectedIndexChanged
    Try
    Catch ex As Exception
    End Try
  End Sub

   '----------------------------------------------------------------------
   ' Constructor
   '----------------------------------------------------------------------
  Public Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

   '----------------------------------------------------------------------
   ' Constructor
   '----------------------------------------------------------------------
  Public Sub New(ByVal myLocalFormGeneratorRepository As EA.Repository, ByVal pConnector As EA.Connector)

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _Repository = myLocalFormGeneratorRepository
    _Connector = pConnector

  End Sub

  '----------------------------------------------------------------------------------------
  ' Cancel button listener
  '----------------------------------------------------------------------------------------
  Private Sub btCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCancel.Click

    ' DialogResult is not set here, so only a successful save reports OK.
    Me.Close()

  End Sub

  '----------------------------------------------------------------------------------------
  ' Save button listener
  '----------------------------------------------------------------------------------------
  Private Sub btSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSave.Click
    Try

      ' A False return is treated as failure and logged with the entered name appended.
      If Not VelriNex.xeaObject.xeaConnectorTaggedValues.setValue(_Repository, _Connector, tbName.Text, tbValue.Text, True, False) Then
        PririLia.xeaLogger.reportApplicationError("Failed to created tagged value" & tbName.Text, "")
        ' This skips to the Close call, so the form closes without reporting OK.
        Exit Try
      Else
        Me.DialogResult = Windows.Forms.DialogResult.OK
      End If

    Catch ex As Exception
      ' The exception is logged, not rethrown, and the form still closes.
      PririLia.xeaLogger.reportException("frm Add Tagged Value Save exception", ex.ToString)
    End Try
    ' This runs on success, failure and exception alike, so the dialog never stays open for a
    ' retry.
    Me.Close()
  End Sub
End Class
End Namespace
