' Runs a start-up self check that writes application, environment and settings details to
' xeaLogger. Each probe sits in its own Try, so a failing one is reported and the rest still run.
' A settings round trip then saves a known value, reads it back and logs whether the test passed.
' Run returns True whenever the outer block finishes, which the inner handlers make the usual
' case, so the settings result shows only in the log.
Imports PririLia
Imports System.IO


Namespace Systemcheck

Module FirstRunCheck
    Private myFileHandle As FileStream
    Private myStreamWriter As StreamWriter


    ''' <summary>
    ''' Returns False only if an exception escapes the outer Try, in which case the failure line is
    ''' logged in place of the pass lines.
    ''' </summary>
    Friend Function Run() As Boolean
        ' At the moment all this does is check that any new settings work OK.
        Try
            Try

                xeaLogger.write("=====Start of system check =======", 0, "")

                ' get the version number of this assembly

                Try
                    ' Each probe logs one value, and its handler prefixes the exception text with
                    ' the probe's name so a failure can be traced in the log.
                    xeaLogger.write("Title = " & My.Application.Info.Title, 0, "")
                Catch ex As Exception
                    Dim myex As String = "Title exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try

                Try
                    xeaLogger.write("Assembly name = " & System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName), 0, "")
                Catch ex As Exception
                    Dim myex As String = "Assembly name exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try

                Try
                    ' Logged as Major.Minor.Build.Revision, for example 1.2.0.5.
                    xeaLogger.write("Version " & My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString & "." & My.Application.Info.Version.Build.ToString & "." & My.Application.Info.Version.Revision.ToString, 0, "")
                Catch ex As Exception
                    Dim myex As String = "Features exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try


                Try
                    xeaLogger.write(My.Application.Info.Copyright, 0, "")

                Catch ex As Exception
                    Dim myex As String = "Copyright exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try

                Try
                    xeaLogger.write("Company name = " & My.Application.Info.CompanyName, 0, "")

                Catch ex As Exception
                    Dim myex As String = "Company name exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try


                Try
                    xeaLogger.write("OS = " & Environment.OSVersion.ToString, 0, "")

                Catch ex As Exception
                    Dim myex As String = "OS exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try


                Try
                    xeaLogger.write("Machine Name = " & Environment.MachineName.ToString, 0, "")

                Catch ex As Exception
                    Dim myex As String = "Machine name exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try

                Try
                    ' Only checks that a StackTrace can be created; the trace itself is discarded.
                    Dim pt As New StackTrace
                    xeaLogger.write("Stack trace set up OK", 0, "")

                Catch ex As Exception
                    Dim myex As String = "Stack trace exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try


                Try
                    ' Logs the path of the user's Documents folder as the log file directory.
                    xeaLogger.write("Log file directory " & My.Computer.FileSystem.SpecialDirectories.MyDocuments, 0, "")
                Catch ex As Exception
                    Dim myex As String = "My docs exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try


                Try
                    ' This first value is overwritten by the round-trip test that follows.
                    My.Settings.TestSetting = "TEST"
                    My.Settings.Save()
                    xeaLogger.write("Saving settings OK", 0, "")

                Catch ex As Exception
                    Dim myex As String = "writing test exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                End Try


            Catch ex As Exception
                Dim myex As String = "Load exception = " & ex.ToString
                xeaLogger.reportException(myex, "")
            End Try

            Try
                ' Cleared only by an exception while saving or reading; a read-back value that
                ' differs is logged as a read error but still counts as passed.
                Dim success As Boolean = True
                Try
                    My.Settings.TestSetting = "TEST Setting 1234"
                    My.Settings.Save()
                    xeaLogger.write("Settings saved OK", 0, "")

                Catch ex As Exception
                    Dim myex As String = "writing test exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                    success = False
                End Try

                Try
                    ' Reads back the value just saved and compares it with the exact string
                    ' written.
                    Dim result As String = My.Settings.TestSetting
                    If result <> ("TEST Setting 1234") Then
                        Dim rs As String = "setting error - set as TEST Setting 1234 read as " & result
                        xeaLogger.write("Settings read error " & rs, 0, "")
                    Else
                        xeaLogger.write("Settings read OK", 0, "")
                    End If
                Catch ex As Exception
                    Dim myex As String = "writing test exception = " & ex.ToString
                    xeaLogger.reportException(myex, "")
                    success = False
                End Try

                If success Then
                    xeaLogger.write("Settings test passed", 0, "")
                Else
                    xeaLogger.write("Settings test failed", 0, "")
                End If
            Catch ex As Exception
                Dim myex As String = "Different settings test exception = " & ex.ToString
                xeaLogger.reportException(myex, "")

            End Try

            xeaLogger.write("=====End of system check =======", 0, "")

            xeaLogger.write("Tests on load OK ", 0, "")
            xeaLogger.write("First Run Check PASSED", 0, "")
            ' Reached whatever the settings test result was.
            Return True
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        ' Only reached after the outer catch has fired.
        xeaLogger.write("First Run Check failed !!!!!!!", 0, "")
        Return False
    End Function

End Module
End Namespace
