' Provides one shared trace window and an optional log file for the application, all reached
' through shared members. Callers use write, DebugWrite or the report methods. write counts each
' call, creates the window and a timestamped UTF-8 file in My Documents when needed, and filters
' by numeric level. It then appends the line to the window's list and to the file. The form held
' in theTraceWindow owns the list, the per-line details and the level buttons, while the tracing,
' logging and level flags live in shared fields that are mirrored to My.Settings.
Option Strict On
Imports System.IO

Public Class xeaLogger

    ''' <summary>
    ''' Levels are compared numerically, and the aliases share values: Info and Emergency are 0,
    ''' Error is 1, and Detail through xeaFullTrace are 3, so no comparison or Case can tell an
    ''' alias from its target.
    ''' </summary>
    Enum XEALogLevel
        Information = 0
        Application = 1
        Critical = 2
        Exception = 3
        Info = Information
        [Error] = Application
        Emergency = Information
        Detail = Exception
        Detailed = Exception
        MostDetail = Exception
        MessagesMost = Exception
        DEBUG = Exception
        xeaFullTrace = Exception
        XEALogOff = 4
    End Enum
    ''' <summary>
    ''' Prefix of the log file name. It is read only when the stream is first opened, so changing it
    ''' later does not rename the current file.
    ''' </summary>
    Public Shared LogFileRoot As String = "eaFormsLogFile"

    'static variable holding single instance
    Dim Shared debugWriteFlag As Boolean = False
    ''' <summary>
    ''' The form is built during type initialization. Because New is private, only this class can
    ''' create trace windows.
    ''' </summary>
    Dim Shared theTraceWindow As New xeaLogger()
    Dim Shared _logFileNameRoot As String = ""
    Dim Shared _logFileName As String = ""
    ''' <summary>
    ''' Opened by the first write while logging is on and reused after that. Setting LogFileOn to
    ''' False only stops writes, so turning it back on appends to the same file.
    ''' </summary>
    Shared myStreamWriter As StreamWriter
    Dim Shared _LogFileOn As Boolean = My.Settings.LoggingOn
    Dim Shared _TracingOn As Boolean = My.Settings.TracingOn
    Dim Shared _TraceLevel As XEALogLevel = CType(My.Settings.TraceLevel, XEALogLevel)

    ''' <summary>
    ''' Keys are LBTrace item indices, so details stay tied to the exact list line they were added
    ''' with.
    ''' </summary>
    Private detailsDictionary As New Dictionary(Of Integer, String)
    Dim Shared _criticalcount As Integer = 0
    Dim Shared _errorcount As Integer = 0
    Dim Shared _exceptioncount As Integer = 0
    Dim Shared _infocount As Integer = 0

    ''' <summary>
    ''' Rereads the settings, so every replacement window starts from the saved flags rather than
    ''' the ones current in memory.
    ''' </summary>
    Private Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        _TracingOn = My.Settings.TracingOn
        _TraceLevel = CType(My.Settings.TraceLevel, XEALogLevel)
        _LogFileOn = My.Settings.LoggingOn

    End Sub
    ''' <summary>
    ''' Persists the flag and shows or hides the window, creating a new window when tracing is
    ''' turned on.
    ''' </summary>
    Public Shared Property TracingOn() As Boolean
        Get
            Return _TracingOn
        End Get
        Set(value As Boolean)
            _TracingOn = value
            My.Settings.TracingOn = value
            My.Settings.Save()
            ShowTraceWindow(_TracingOn)
        End Set
    End Property
    ''' <summary>
    ''' Affects only later writes. The radio buttons of an open window are not updated to match.
    ''' </summary>
    Public Shared Property TraceLevel() As XEALogLevel
        Get
            Return _TraceLevel
        End Get
        Set(value As XEALogLevel)
            _TraceLevel = value
            My.Settings.TraceLevel = value
            My.Settings.Save()

        End Set
    End Property

    ''' <summary>
    ''' Builds a window if needed so the file-name box can reflect the new state.
    ''' </summary>
    Public Shared Property LogFileOn() As Boolean
        Get
            Return _LogFileOn
        End Get
        Set(value As Boolean)
            _LogFileOn = value
            My.Settings.LoggingOn = value
            My.Settings.Save()
            EnsureTraceWindowAvailable()
            If value Then
                theTraceWindow.tbLogFilename.Text = _logFileName
            Else
                theTraceWindow.tbLogFilename.Text = "Logging file not enabled"
            End If

        End Set
    End Property

    Public Shared Sub ShowTraceWindow(ByVal pShow As Boolean)
        If pShow Then
            EnsureTraceWindowAvailable()
            ShowWindow(True)
        Else
            ShowWindow(False)
        End If

    End Sub
    ''' <summary>
    ''' Replaces the window when it is missing or disposed, which is the case after the user has
    ''' closed it.
    ''' </summary>
    Private Shared Sub EnsureTraceWindowAvailable()
        If Not theTraceWindow Is Nothing Then
            If theTraceWindow.IsDisposed Then
                theTraceWindow = New xeaLogger
            End If
        Else
            theTraceWindow = New xeaLogger
        End If
    End Sub
    ''' <summary>
    ''' Does nothing when the window has been cleared by BTCancelTracing.
    ''' </summary>
    Private Shared Sub ShowWindow(ByVal pShow As Boolean)
        If theTraceWindow Is Nothing Then
            Exit Sub
        End If
        If pShow Then
            theTraceWindow.Show()
        Else
            theTraceWindow.Hide()
        End If

    End Sub
    Public Shared Sub EnableDebugWrite(ByVal pState As Boolean)
        debugWriteFlag = pState

    End Sub
    ''' <summary>
    ''' Writes at Information level, and only after EnableDebugWrite(True). The flag starts as
    ''' False.
    ''' </summary>
    Public Shared Sub DebugWrite(ByVal pInfo As String)
        If debugWriteFlag Then
            write(pInfo)
        End If
    End Sub
    ''' <summary>
    ''' Every exception is swallowed, so logging can never throw into the caller.
    ''' </summary>
    Public Shared Sub write(ByVal s As String, Optional ByVal level As XEALogLevel = XEALogLevel.Information, Optional ByVal details As String = "")

        Try
            ' Counted before filtering, so InfoCount includes calls that are later filtered out.
            _infocount += 1
            'First we check that the trace window exists and if it needs to, create it.
            If theTraceWindow Is Nothing Then
                ' Checks only for Nothing. A disposed window is replaced further down, and only
                ' when tracing is on.
                theTraceWindow = New xeaLogger
            End If

            'Next we check the logging state and create the file if needed
            If _LogFileOn And myStreamWriter Is Nothing Then
                _logFileNameRoot = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & LogFileRoot
                ' The name is the Documents path, the prefix, a yyyyMMdd_HHmmss stamp and .txt.
                ' Append mode means a second session started within the same second continues the
                ' same file.
                _logFileName = _logFileNameRoot & String.Format("{0:yyyyMMdd_HHmmss}.txt", DateTime.Now)

                myStreamWriter = New StreamWriter(_logFileName, True, System.Text.Encoding.UTF8)

                'Ensures that written values are flushed to disk immediately
                myStreamWriter.AutoFlush = True
                myStreamWriter.WriteLine("Starting log file session @ " + DateAndTime.Now.ToString)
                theTraceWindow.tbLogFilename.Text = _logFileName
            End If


            ' A line passes when its value is at most the trace level. With Critical (2), levels
            ' 0, 1 and 2 pass and Exception (3) is dropped.
            If level <= _TraceLevel Then

                'This is where we do the writing of the trace info
                s = CStr(DateAndTime.Now) & " -  " & s
                If _TracingOn Then
                    EnsureTraceWindowAvailable()
                    ' The header is added only when this call is the first counted one. If the
                    ' first call was filtered out, no header appears until InfoCount is reset to
                    ' 0.
                    If InfoCount = 1 Then

                        Dim ctitle As String = My.Application.Info.Copyright
                        Dim cname As String = My.Application.Info.CompanyName
                        Dim machineName As String = System.Environment.MachineName.ToString
                        Dim op As String = System.Environment.OSVersion.ToString
                        Dim Ver As String = "Machine Name = " + machineName

                        theTraceWindow.LBTrace.Items.Add(ctitle)
                        theTraceWindow.LBTrace.Items.Add(cname)

                        theTraceWindow.LBTrace.Items.Add(op)
                        theTraceWindow.LBTrace.Items.Add(Ver)
                    End If

                    theTraceWindow.LBTrace.Items.Add(s)

                    ' Selecting the new last item scrolls it into view. This fires
                    ' LBTrace_SelectedIndexChanged before addDetails stores the key, which is why
                    ' addDetails enables the button itself.
                    theTraceWindow.LBTrace.SelectedIndex = theTraceWindow.LBTrace.Items.Count - 1
                    If Not details = "" Then
                        theTraceWindow.addDetails(details)
                    End If
                    theTraceWindow.Refresh()
                End If

                ' The file receives every line that passed the level filter. The added vbCrLf
                ' plus WriteLine leave a blank line after each entry.
                If _LogFileOn And Not myStreamWriter Is Nothing Then
                    s = s & vbCrLf
                    myStreamWriter.WriteLine(s)
                    theTraceWindow.tbLogFilename.Text = _logFileName

                End If
                    
                ' Hides the window after a write when tracing is off, and shows it when tracing is
                ' on.
                ShowWindow(_TracingOn)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Must run after the line is added, so that Count - 1 is the index of that line.
    ''' </summary>
    Private Sub addDetails(ByVal s As String)
        btMoreDetails.Enabled = True
        detailsDictionary.Add(LBTrace.Items.Count - 1, s)
    End Sub

    ''' <summary>
    ''' Clearing the reference first makes the ShowWindow call reached through FormClosing and
    ''' TracingOn a no-op. The next write then creates a fresh window.
    ''' </summary>
    Private Sub BTCancelTracing_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTCancelTracing.Click
        theTraceWindow = Nothing
        _TracingOn = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' The list and the dictionary are cleared together, so new indices starting from 0 never
    ''' collide with old keys in Add.
    ''' </summary>
    Private Sub BTClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTClear.Click
        LBTrace.Items.Clear()
        detailsDictionary.Clear()
        btMoreDetails.Enabled = False
    End Sub

    ''' <summary>
    ''' Each level handler ignores Checked, so it also runs when its button is cleared and saves its
    ''' own level then too.
    ''' </summary>
    Private Sub RBException_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBException.CheckedChanged
        _TraceLevel = XEALogLevel.Exception
        My.Settings.TraceLevel = CInt(XEALogLevel.Exception)
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    Private Sub RBCritical_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBCritical.CheckedChanged
        _TraceLevel = XEALogLevel.Critical
        My.Settings.TraceLevel = CInt(XEALogLevel.Critical)
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    Private Sub RBApplication_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBApplication.CheckedChanged
        _TraceLevel = XEALogLevel.Application
        My.Settings.TraceLevel = CInt(XEALogLevel.Application)
        My.Settings.Save()
        btMarker.Enabled = True

    End Sub

    Private Sub RBAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBAll.CheckedChanged
        _TraceLevel = XEALogLevel.Information
        My.Settings.TraceLevel = CInt(XEALogLevel.Information)
        My.Settings.Save()
        btMarker.Enabled = True
    End Sub

    ''' <summary>
    ''' Every item is a string, because write only ever adds strings.
    ''' </summary>
    Private Sub BTCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTCopyToClipboard.Click
        Dim traceInfo As String = "Trace Information" & vbCrLf & "==========================" & vbCrLf & vbCrLf
        Dim s As String
        For Each i In LBTrace.Items
            s = CType(i, String)
            traceInfo = traceInfo & s & vbCrLf
        Next
        Clipboard.Clear()
        Clipboard.SetText(traceInfo)

    End Sub

    ''' <summary>
    ''' Index 0 is skipped. With no selection the index is -1, which is never a key.
    ''' </summary>
    Private Sub btMoreDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMoreDetails.Click
        Dim index As Integer
        index = CInt(LBTrace.SelectedIndex)
        If index = 0 Then Exit Sub

        If detailsDictionary.ContainsKey(index) Then
            MsgBox(detailsDictionary.Item(index), MsgBoxStyle.SystemModal, "Error details")
        End If
    End Sub

    ''' <summary>
    ''' Information is 0, the lowest value, so the marker passes the filter at every defined level.
    ''' </summary>
    Private Sub btMarker_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btMarker.Click

        Try
            write("================== " & DateTime.Now.ToString & "======================")
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Goes through the property, so the off state is saved and ShowTraceWindow(False) runs.
    ''' </summary>
    Private Sub xeaLogger_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        TracingOn = False

    End Sub

    ''' <summary>
    ''' Setting Checked raises the matching level handler, which saves the same level again. A level
    ''' of 4 matches no Case, so no button is checked.
    ''' </summary>
    Private Sub VELVIVANLogger_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "DorviBex Logger"

        Me.Location = My.Settings.Location
        tbLogFilename.Text = "No log file"


        Select Case _TraceLevel
            Case XEALogLevel.Critical
                RBCritical.Checked = True
                btMarker.Enabled = True
            Case XEALogLevel.Application
                RBApplication.Checked = True
                btMarker.Enabled = True
            Case XEALogLevel.Information
                RBAll.Checked = True
                btMarker.Enabled = True
            Case XEALogLevel.Exception
                RBException.Checked = True
                btMarker.Enabled = True
        End Select


    End Sub

    ''' <summary>
    ''' Saves the window position along with the current flags, so the next window opens where this
    ''' one was.
    ''' </summary>
    Private Sub frmInlineFormatting_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        My.Settings.Location = Me.Location
        My.Settings.LoggingOn = _LogFileOn
        My.Settings.TracingOn = _TracingOn
        My.Settings.TraceLevel = CInt(_TraceLevel)
        My.Settings.Save()

    End Sub

    ''' <summary>
    ''' Enables details only for a selected line, other than the first, that has a stored entry.
    ''' </summary>
    Private Sub LBTrace_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBTrace.SelectedIndexChanged
        Dim index As Integer
        index = CInt(LBTrace.SelectedIndex)

        btMoreDetails.Enabled = If(index = 0, False, detailsDictionary.ContainsKey(index))


    End Sub


    ''' <summary>
    ''' Writes at the current trace level, so every line passes the filter. Each call also adds to
    ''' InfoCount.
    ''' </summary>
    Private Shared Sub outputInfo()
        Try
            Dim ctitle As String

            ctitle = My.Application.Info.Copyright
            Dim cname As String = My.Application.Info.CompanyName
            Dim op As String = System.Environment.OSVersion.ToString
            Dim machineName As String = "Machine Name = " + System.Environment.MachineName.ToString
            write(ctitle, _TraceLevel)
            write(cname, _TraceLevel)
            write(op, _TraceLevel)
            write(machineName, _TraceLevel)

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Frame 0 is this method, so frame 1 is the caller. A call from Save in Form1 logs
    ''' "Form1&gt;&gt;Save error: s" at Application level, with errorString as the line's details.
    ''' </summary>
    Public Shared Sub reportApplicationError(ByVal s As String, Optional ByVal errorString As String = "")
        Try
            _errorcount += 1

            Dim st1 As StackTrace = New StackTrace
            Dim method As String = st1.GetFrame(1).GetMethod.Name
            Dim [module] As String = st1.GetFrame(1).GetMethod.ReflectedType.Name
            write([module] & ">>" & method & " error: " & s, XEALogLevel.Application, errorString)
        Catch ex As Exception
            write("VELVIVANLogger: reportApplication exception", XEALogLevel.Critical, ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Increments the exception counter but logs at Application level with the word "exception", so
    ''' it passes the filter exactly as reportApplicationError does.
    ''' </summary>
    Public Shared Sub reportException(ByVal s As String, Optional ByVal errorString As String = "")
        Try
            _exceptioncount += 1

            Dim st1 As StackTrace = New StackTrace
            Dim method As String = st1.GetFrame(1).GetMethod.Name
            Dim [module] As String = st1.GetFrame(1).GetMethod.ReflectedType.Name
            write([module] & ">>" & method & " exception: " & s, XEALogLevel.Application, errorString)
        Catch ex As Exception
            write("VELVIVANLogger: reportException exception", XEALogLevel.Critical, ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Logs at Critical (2), so it is dropped when the trace level is Information or Application.
    ''' </summary>
    Public Shared Sub reportCriticalError(ByVal s As String, Optional ByVal errorString As String = "")
        Try
            _criticalcount += 1

            Dim st1 As StackTrace = New StackTrace
            Dim method As String = st1.GetFrame(1).GetMethod.Name
            Dim [module] As String = st1.GetFrame(1).GetMethod.ReflectedType.Name
            write([module] & ">>" & method & " error: " & s, XEALogLevel.Critical, errorString)
        Catch ex As Exception
            write("VELVIVANLogger: Error reporting error", XEALogLevel.Critical, ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' The setter allows a reset. Setting it to 0 makes the next write count 1 and show the header
    ''' again.
    ''' </summary>
    Public Shared Property InfoCount() As Integer
        Get
            Return _infocount
        End Get
        Set(value As Integer)
            _infocount = value
        End Set
    End Property
    Public Shared Property ErrorCount() As Integer
        Get
            Return _errorcount
        End Get
        Set(value As Integer)
            _errorcount = value
        End Set
    End Property
    Public Shared Property CriticalCount() As Integer
        Get
            Return _criticalcount
        End Get
        Set(value As Integer)
            _criticalcount = value
        End Set
    End Property
    Public Shared Property ExceptionCount() As Integer
        Get
            Return _exceptioncount
        End Get
        Set(value As Integer)
            _exceptioncount = value
        End Set
    End Property

End Class
