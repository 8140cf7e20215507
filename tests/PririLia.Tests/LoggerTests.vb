Imports System.IO
Imports PririLia
Imports Xunit

' Job D4: tracing and logging through the trace window.
Public Class LoggerTests

    ''' <summary>
    ''' Finds the open trace window by its type; First throws if no open form is an xeaLogger, so
    ''' callers use this only after tracing has been switched on.
    ''' </summary>
    Private Shared Function TraceWindow() As Form
        Return Application.OpenForms.Cast(Of Form)().First(Function(f) TypeOf f Is xeaLogger)
    End Function

    ''' <summary>
    ''' Finds the trace list box by control name, searching nested child controls because of the
    ''' True argument, and returns each item's text in display order.
    ''' </summary>
    Private Shared Function TraceLines() As List(Of String)
        Dim lb = CType(TraceWindow().Controls.Find("LBTrace", True)(0), ListBox)
        Return lb.Items.Cast(Of Object)().Select(Function(i) i.ToString()).ToList()
    End Function

    <Fact>
    Public Sub MessageAtOrBelowTraceLevelIsShownAndAboveIsNot_AndLogFileReceivesIt()
        ' The assertions below expect Info and Error messages to pass this Application threshold
        ' and Detail messages to be dropped, both in the window and in the log file.
        xeaLogger.TraceLevel = xeaLogger.XEALogLevel.Application
        xeaLogger.LogFileOn = True
        xeaLogger.TracingOn = True
        xeaLogger.write("shown-info", xeaLogger.XEALogLevel.Info)
        xeaLogger.write("shown-error", xeaLogger.XEALogLevel.Error)
        xeaLogger.write("hidden-detail", xeaLogger.XEALogLevel.Detail)
        Dim lines = TraceLines()
        ' EndsWith allows for whatever the logger puts in front of the message on each trace line.
        Assert.Contains(lines, Function(l) l.EndsWith("shown-info"))
        Assert.Contains(lines, Function(l) l.EndsWith("shown-error"))
        Assert.DoesNotContain(lines, Function(l) l.Contains("hidden-detail"))

        ' The log file path is read from the trace window's text box, and its backslashes are
        ' turned into slashes so the path opens where '/' is the separator.
        Dim fileName = CType(TraceWindow().Controls.Find("tbLogFilename", True)(0), TextBox).Text
        ' FileShare.ReadWrite lets the test read the file while the logger may still hold it open
        ' for writing.
        Using r As New StreamReader(New FileStream(fileName.Replace("\", "/"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Dim text = r.ReadToEnd()
            Assert.Contains("shown-error", text)
            Assert.DoesNotContain("hidden-detail", text)
        End Using
        ' The log file keeps receiving lines while the trace window is off.
        xeaLogger.TracingOn = False
        xeaLogger.write("file-only-line", xeaLogger.XEALogLevel.Info)
        Using r As New StreamReader(New FileStream(fileName.Replace("\", "/"), FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Assert.Contains("file-only-line", r.ReadToEnd())
        End Using
        ' Tracing is switched back on and the window is closed with its cancel button, and the log
        ' file is turned off, so these shared static settings do not carry into other tests.
        xeaLogger.TracingOn = True
        CType(TraceWindow().Controls.Find("BTCancelTracing", True)(0), Button).PerformClick()
        xeaLogger.LogFileOn = False
    End Sub

End Class
