' Runs a self-check when the form loads and again on the Run button, filling text boxes with
' application, machine and settings details and logging OK or an exception for each step through
' xeaLogger. Every step bumps the instance counter sequence and shows it in tbSequence first, so
' the number left on screen tells which step was reached. The steps open a timestamped log file in
' My Documents, then round-trip a test value through My.Settings, then list the menu entries for
' the current operating mode. Other buttons clear the boxes, reset chosen settings, copy a picture
' of the form to the clipboard or fill a ListView from a list.
Imports System.IO
Imports System.Collections.Generic
Imports eaFormslibrary.useful
Imports eaFormslibrary
Imports PririLia
Imports VelriNex


Namespace Systemcheck
Partial Friend Class frmSystemCheck
    ''' <summary>
    ''' Starts at 1 and is never reset, so one full dotest pass ends at 19 and a second pass
    ''' continues from there and ends at 37.
    ''' </summary>
    Private sequence As Integer = 1
    ''' <summary>
    ''' Shared across instances; opened and closed inside dotest, so it stays open only for part of
    ''' one pass.
    ''' </summary>
    Shared myStreamWriter As StreamWriter
    Shared myFileHandle As FileStream
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub


    ''' <summary>
    ''' Runs the whole check as soon as the form is first shown.
    ''' </summary>
    Private Sub frmEnvironmentTest_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        dotest()


    End Sub

    ''' <summary>
    ''' Each step sits in its own Try, so one failing step is logged and the following steps still
    ''' run.
    ''' </summary>
    Private Sub dotest()
        ' This outer handler only catches what escapes the per-step handlers, for example an
        ' exception thrown while logging; it logs the counter too.
        Try

            xeaLogger.write("=====Start of system check =======")

            Try
                ' Each step increments before it acts, so the first step of the first pass shows
                ' 2.
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbTitle.Text = My.Application.Info.Title
                xeaLogger.write("Title OK")

            Catch ex As Exception
                Dim errormsg As String = "Title exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbAssemblyname.Text = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
                xeaLogger.write("Name OK")
            Catch ex As Exception
                Dim errormsg As String = "Assembly name exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try


            Try
                sequence += 1
                tbSequence.Text = sequence.ToString

                ' Builds major.minor.build.revision from the assembly version.
                tbfeatures.Text = "Version " & My.Application.Info.Version.Major.ToString & _
                  "." & My.Application.Info.Version.Minor.ToString & "." & _
                  My.Application.Info.Version.Build.ToString & "." & _
                  My.Application.Info.Version.Revision.ToString

                xeaLogger.write("Version OK")


            Catch ex As Exception
                Dim errormsg As String = "Features exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try
            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbCopyright.Text = My.Application.Info.Copyright
                xeaLogger.write("Copyright OK")
            Catch ex As Exception
                Dim errormsg As String = "Copyright exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try
            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbCompanyName.Text = My.Application.Info.CompanyName
                xeaLogger.write("Company name OK")
            Catch ex As Exception
                Dim errormsg As String = "Company name exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try
            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbOS.Text = "OS = " & Environment.OSVersion.ToString
                xeaLogger.write("OS OK")
            Catch ex As Exception
                Dim errormsg As String = "OS exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbMachine.Text = "Machine Name = " & Environment.MachineName.ToString
                xeaLogger.write("Machine name OK")
            Catch ex As Exception
                Dim errormsg As String = "Machine name exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try
            ' Stays Nothing if the StackTrace constructor throws, and then both caller steps below
            ' fail and are logged.
            Dim st As StackTrace = Nothing


            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                ' Frame 0 of this trace is dotest itself, so frame 1 is its caller.
                st = New StackTrace()
                xeaLogger.write("Stack trace set up OK")
            Catch ex As Exception
                Dim errormsg As String = "Stack trace exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            ' Get calling method name.
            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                ' Normally frmEnvironmentTest_Load on startup or Run_Tests after a click, since
                ' those are the two callers of dotest.
                tbCallingMethod.Text = st.GetFrame(1).GetMethod.Name
                xeaLogger.write("Calling Method OK")
            Catch ex As Exception
                Dim errormsg As String = "Calling Method exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            ' Get calling class name.

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                ' ReflectedType of the caller method gives the class that declared it, which is
                ' this form for both callers.
                tbCallingClass.Text = st.GetFrame(1).GetMethod.ReflectedType.Name
                xeaLogger.write("Calling name OK")
            Catch ex As Exception
                Dim errormsg As String = "Calling Class exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                tbMyDocs.Text = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                xeaLogger.write("My directory OK")
            Catch ex As Exception
                Dim errormsg As String = "My docs exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                ' The name is My Documents plus SystemTestLogFile, then the local time as
                ' four-digit year, month and day, an underscore and 24-hour hours, minutes and
                ' seconds, then .txt.
                Dim logfilename As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\SystemTestLogFile"
                logfilename = logfilename & String.Format("{0:yyyyMMdd_HHmmss}.txt", DateTime.Now)
                ' Opened in append mode with UTF-8, so two passes that start in the same second
                ' write to the same file.
                myStreamWriter = New StreamWriter(logfilename, True, System.Text.Encoding.UTF8)
                ' AutoFlush writes each line to disk at once, so the start line survives even if a
                ' later step fails before the close.
                myStreamWriter.AutoFlush = True

                myStreamWriter.WriteLine("Starting log file session @ " & Now.ToString)
                xeaLogger.write("Open file OK")

            Catch ex As Exception
                Dim errormsg As String = "System file exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try


            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                ' This value is overwritten by the round-trip test further down, so it only proves
                ' that a save works.
                My.Settings.TestSetting = "TEST"
                My.Settings.Save()
                xeaLogger.write("Saving settings OK")
            Catch ex As Exception
                Dim errormsg As String = "writing test exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                ' If the open step failed on the first pass, myStreamWriter is Nothing here and
                ' the resulting exception is logged by this step's handler.
                myStreamWriter.WriteLine("Closing file @ " & Now.ToString)
                myStreamWriter.Close()
                xeaLogger.write("Close file OK")
            Catch ex As Exception
                Dim errormsg As String = "Streamwriter close exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try


        Catch ex As Exception
            sequence += 1
            tbSequence.Text = sequence.ToString
            Dim errormsg As String = "Load exception = " & ex.ToString & " Sequence = " & sequence.ToString

            xeaLogger.reportException(errormsg)
        End Try


        ' Round-trip test: write a known value, save, read it back and compare the text exactly.
        Try
            Dim isequal As Boolean = True
            Try
                sequence += 1
                tbSequence.Text = sequence.ToString

                My.Settings.TestSetting = "TEST Setting 1234"
                My.Settings.Save()
                xeaLogger.write("Settings saved OK")
            Catch ex As Exception
                Dim errormsg As String = "writing test exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
                isequal = False
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                Dim title As String = My.Settings.TestSetting
                ' A mismatch is logged as a plain message, not through reportException, and leaves
                ' this Try without further steps.
                If title <> "TEST Setting 1234" Then
                    Dim errormsg As String = "setting error - set as TEST Setting 1234 read as " & title
                    xeaLogger.write("Settings read error " & errormsg)
                    Exit Try

                Else
                    xeaLogger.write("Settings read OK")
                End If
            Catch ex As Exception
                Dim errormsg As String = "writing test exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
                isequal = False
            End Try

        Catch ex As Exception
            Dim errormsg As String = "Different settings test exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try

        ' readsettings shows the value that the round trip just saved.
        Try
            sequence += 1
            tbSequence.Text = sequence.ToString

            readsettings()
            xeaLogger.write("Readsettings check OK")

        Catch ex As Exception
            Dim errormsg As String = "readsettings check exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try


        Try
            sequence += 1
            tbSequence.Text = sequence.ToString

            ' Called directly here; the menu button calls the same method.
            eaFormsMenu()
            xeaLogger.write("eaFormsMenu check OK")

        Catch ex As Exception
            Dim errormsg As String = "eaForms Menu exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try


        xeaLogger.write("Tests on load OK ")
    End Sub

    ''' <summary>
    ''' Renders the whole form at its outer width and height into a bitmap and places it on the
    ''' clipboard.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btCopyImage2Clipboard.Click
        Dim gfx As System.Drawing.Graphics = Nothing
        Dim dform As Bitmap = Nothing

        Try
            gfx = Me.CreateGraphics()
            dform = New Bitmap(Me.Width, Me.Height)
            ' DrawToBitmap draws the form and its child controls into dform within the given
            ' rectangle.
            Me.DrawToBitmap(CType(dform, Bitmap), New Drawing.Rectangle(0, 0, Me.Width, Me.Height))
            My.Computer.Clipboard.SetImage(dform)
            xeaLogger.write("Copy to clipboard OK")

        Catch ex As Exception
            Dim errormsg As String = "Copy to clipboard exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        Finally
            ' Both objects are disposed in Finally, so they are released whether the copy worked
            ' or not.
            If dform IsNot Nothing Then dform.Dispose()
            If gfx IsNot Nothing Then gfx.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' dotest already handles its own errors, so "Test complete" is logged even when some steps
    ''' failed.
    ''' </summary>
    Private Sub Run_Tests(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRun.Click
        Try
            dotest()
            xeaLogger.write("Test complete")
        Catch ex As Exception
            Dim errormsg As String = "Redo exception = " & ex.ToString
            xeaLogger.reportException(errormsg)

        End Try
    End Sub


    ''' <summary>
    ''' Same settings round trip as in dotest, but a mismatch returns from the whole method with
    ''' Exit Sub. It has no Handles clause.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Dim isequal As Boolean = True
            Try
                sequence += 1
                tbSequence.Text = sequence.ToString

                My.Settings.TestSetting = "TEST Setting 1234"
                My.Settings.Save()
                xeaLogger.write("Settings saved OK")
            Catch ex As Exception
                Dim errormsg As String = "writing test exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
                isequal = False
            End Try

            Try
                sequence += 1
                tbSequence.Text = sequence.ToString
                Dim title As String = My.Settings.TestSetting
                If title <> "TEST Setting 1234" Then
                    Dim errormsg As String = "setting error - set as TEST Setting 1234 read as " & title
                    xeaLogger.write("Settings read error " & errormsg)
                    ' Leaves the method at once; the outer handler and the rest of the method are
                    ' skipped.
                    Exit Sub
                Else
                    xeaLogger.write("Settings read OK")
                End If
            Catch ex As Exception
                Dim errormsg As String = "writing test exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
                isequal = False
            End Try

        Catch ex As Exception
            Dim errormsg As String = "Different settings test exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the result boxes first and resets settings second; a failure in the first block does
    ''' not stop the second.
    ''' </summary>
    Private Sub btReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btReset.Click
        '  reset ui
        Try
            tbAssemblyname.Text = ""
            tbCallingClass.Text = ""
            tbCallingMethod.Text = ""
            tbCompanyName.Text = ""
            tbCopyright.Text = ""
            tbfeatures.Text = ""
            ' The licence type box gets a marker text rather than an empty string.
            tbLicenceType.Text = "Not run yet"
            tbMachine.Text = ""
            tbMyDocs.Text = ""
            tbOS.Text = ""
            tbTitle.Text = ""
            tbMenuOptions.Text = ""
            tblicence.Text = ""
            tbSavedSettings.Text = ""

        Catch ex As Exception
            Dim errormsg As String = "Reset UI exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try

        Try
            Dim res As DateTime = Nothing
            Dim resu As Boolean = Date.TryParse("10/1/2000", res)
            ' Sets TestSetting to a value that differs from the round-trip value, so the next pass
            ' shows the change, and sets FirstRun back to True before saving.
            My.Settings.TestSetting = "Not set"
            My.Settings.FirstRun = True
            My.Settings.Save()

        Catch ex As Exception
            Dim errormsg As String = "Reset settings exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try

        xeaLogger.write("Reset complete OK")
    End Sub


    ''' <summary>
    ''' Shows the stored test setting in tbSavedSettings after two leading line breaks; after a
    ''' successful pass the box reads test setting = TEST Setting 1234.
    ''' </summary>
    Private Sub readsettings()
        Try
            Dim s As String = ""
            s &= vbNewLine

            s &= vbNewLine & "test setting = " & My.Settings.TestSetting

            tbSavedSettings.Text = s
            xeaLogger.write("Settings read OK")
        Catch ex As Exception
            Dim errormsg As String = "get saved settings exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try

    End Sub

    ''' <summary>
    ''' Lets the menu list be rebuilt without running the whole check.
    ''' </summary>
    Private Sub eaFormsMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bteaFormsMenu.Click
        Try
            eaFormsMenu()


        Catch ex As Exception
            Dim errormsg As String = "menu items exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the menu list from eaForms.OperatingMode and writes it into tbMenuOptions as one
    ''' entry per line.
    ''' </summary>
    Private Sub eaFormsMenu()
        Dim tooptions As String()
        Dim outputstring As String
        Dim cast As String
        Try
            ' The design-time list has nine entries, the run-time list eight; only the design-time
            ' list includes Open Form Designer.
            If eaForms.OperatingMode = eaFormslibrary.eaFormsOperatingModes.Modes.DesignTime Then
                tooptions = New String() {"Open Form Designer",
                                    "Edit Element Properties",
                                     "List Form Definitions",
                                     "Settings",
                                     "_________________",
                                     "View licence agreement",
                                     "View licence agreement",
                                     "Help",
                                     "About eaForms"}
                xeaLogger.write("Designer menus set OK")

            Else
                tooptions = New String() {"Edit Element Properties",
                                     "List Form Definitions",
                                     "Settings",
                                     "_________________",
                                     "View licence agreement",
                                     "View licence agreement",
                                     "Help",
                                     "About eaForms"}


                xeaLogger.write("Run time menus set OK")

            End If
            ' Starts with a heading line; each entry then follows on its own line after an
            ' asterisk, so the run-time list gives a heading and eight lines beginning *Edit
            ' Element Properties.
            outputstring = "Menu items enabled by licence"

            For Each cast In tooptions
                outputstring = outputstring & vbNewLine & "*" & cast
            Next
            tbMenuOptions.Text = outputstring
            xeaLogger.write("Menus set based on licence key OK")

        Catch ex As Exception
            Dim errormsg As String = "menu items exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try
    End Sub


    ''' <summary>
    ''' Asks for confirmation and goes on only on Yes; No, Cancel or any other answer returns with
    ''' nothing changed.
    ''' </summary>
    Private Sub btResetALL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btResetALL.Click
        Try
            Select Case eafMsgBox.say("Do you really want to reset ALL settings?", MsgBoxStyle.YesNoCancel, MsgBoxStyle.Question, "Reset ALL???", 0)
                Case MsgBoxResult.Yes
                Case MsgBoxResult.No
                    Exit Sub
                Case Else
                    Exit Sub
            End Select
            ' FirstRun is saved on its own first, so it is stored even if the larger reset block
            ' below throws.
            Try
                My.Settings.FirstRun = True
                My.Settings.Save()

            Catch ex As Exception
                Dim errormsg As String = "Reset settings exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try

            Try


                ' Switches tracing and the log file off and sets the trace level to Detailed, then
                ' sets the EFCP colours and the main settings before the first save.
                xeaLogger.TracingOn = False
                xeaLogger.TraceLevel = xeaLogger.XEALogLevel.Detailed
                xeaLogger.LogFileOn = False
                ' Set to True again here, so it is saved a second time along with the other
                ' values.
                My.Settings.FirstRun = True
                EFCP.FormBackColor = Color.White
                EFCP.FormForeColor = Color.Black
                EFCP.ControlForeColor = Color.Black
                EFCP.ControlBackColor = Color.Wheat
                My.Settings.Autoload = True
                My.Settings.RunTimeMode = False
                My.Settings.Save()

                ' These three are set after the first Save in this block and are saved straight
                ' after.
                My.Settings.OnlyUseEnabledMDGs = False
                My.Settings.EnableToolTips = False
                My.Settings.InterceptComposites = False
                ' This second save stores the three values set after the first save.
                My.Settings.Save()
            Catch ex As Exception
                Dim errormsg As String = "Reset application settings exception = " & ex.ToString
                xeaLogger.reportException(errormsg)
            End Try


        Catch ex As Exception
            Dim errormsg As String = "Reset AddIn settings exception = " & ex.ToString
            xeaLogger.reportException(errormsg)
        End Try

    End Sub


    ''' <summary>
    ''' Fills plv with a single full-width column and one row for each element of plist.
    ''' </summary>
    Private Sub initform(ByVal plv As System.Windows.Forms.ListView, ByVal plist As ArrayList)

        Try
            ' A Nothing list view returns quietly without logging.
            If plv Is Nothing Then

                Return
            End If

            ' Columns and items are cleared first, so repeated calls replace the content rather
            ' than adding to it.
            plv.Columns.Clear()
            plv.Items.Clear()

            plv.Visible = True

            plv.View = View.Details
            plv.GridLines = True
            Dim w As Integer = plv.Width
            Dim h As System.Windows.Forms.ColumnHeader
            h = plv.Columns.Add("Designer licence information")

            ' The one column takes the whole current width of the control; later resizing does not
            ' change it.
            h.Width = w

            Dim t As String
            Dim i As System.Windows.Forms.ListViewItem
            ' Each element is converted to String; an element that cannot be converted throws, and
            ' the rows added before it stay in place.
            For Each t In plist
                i = plv.Items.Add(t)

            Next
        Catch ex As Exception
            ' Only the exception text is logged here, without a prefix naming the step.
            Dim errormsg As String = ex.ToString
            xeaLogger.reportException(errormsg)
        End Try

    End Sub



End Class
End Namespace
