' A date-picking dialog: the constructor starts the month calendar at the parsed pDate string, or
' at the current time if pDate cannot be parsed, and currentDate holds the chosen value for the
' caller to read after the form closes. The format button edits the saved picker format in
' frmSetDateFormat and stores it in user settings.
Option Explicit On

Imports System.Windows.Forms

Namespace FGGadgets
Friend Class frmDate

    Public Sub New(ByVal pDate As String)
        MyBase.New()
        'This call is required by the designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        Try
            ' Any parse failure, such as an empty string or text like "abc", falls back to Now, so
            ' currentDate is always set before SetDate runs.
            Try
                Me.currentDate = Date.Parse(pDate)
            Catch ex As Exception
                Me.currentDate = Now
            End Try
            Me.MonthCalendar1.SetDate(Me.currentDate)
        Catch exc1 As ArgumentOutOfRangeException
            PririLia.xeaLogger.reportException("Invalid initial date " & exc1.ToString, "")
        Catch exc2 As Exception
            PririLia.xeaLogger.reportException(exc2.ToString, "")
        End Try
    End Sub

    Public Property currentDate() As Date

    Private Sub btOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btOK.Click
        Me.Close()
    End Sub

    Private Sub MonthCalendar1_DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles MonthCalendar1.DateSelected
        ' currentDate changes only here after construction; e.Start is the first day of the
        ' selected range.
        Me.currentDate = e.Start
    End Sub

    Private Sub btFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFormat.Click
        Dim frmFormat As New frmSetDateFormat(My.Settings.DatePickerFormat)
        Dim myRes As System.Windows.Forms.DialogResult
        myRes = frmFormat.ShowDialog
        If myRes = Windows.Forms.DialogResult.OK Then
            ' Saving persists the text, so the next frmSetDateFormat opens with it instead of the
            ' yyyy-MM-dd default it uses for an empty setting.
            My.Settings.DatePickerFormat = frmFormat.tbDateFormat.Text
            My.Settings.Save()
        End If
    End Sub

End Class
End Namespace
