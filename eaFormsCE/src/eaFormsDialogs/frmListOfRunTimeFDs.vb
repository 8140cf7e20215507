' Shows the run-time form definitions held in EFCP.RTFS as a three-column list, and lets the user
' reload them or choose a different definitions file. On load the filename box is filled from
' EFCP.RTFSFilename, or from EFCP.AccessRTFilename when that is empty. Refreshlist then rebuilds
' the columns through init_lv and adds one row per definition. Both file buttons call LoadFDs and
' store the name it returns back into EFCP.RTFSFilename before refreshing. Each handler catches
' its own exceptions and reports them through xeaLogger.
Option Strict On
Imports eaFormslibrary
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary.support
Imports VelriNex.util
Imports PririLia


Namespace eaFormsDialogs
Friend Class frmListOfRunTimeFDs
    ' class determines form list sort column
    Private sortColumn As Integer = -1

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub frmListOfRTFDs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' get the filename last used by eaForms to load the definitions
            tbUserRTFilename.Text = EFCP.RTFSFilename

            'if no file name present use the default name
            If tbUserRTFilename.Text = "" Then
                ' With no stored name the default file is shown and the default-file label made
                ' visible.
                tbUserRTFilename.Text = EFCP.AccessRTFilename
                lbDefaultRTFDFilename.Visible = True
                ' Writing the default back means later loads and the file dialog start from this
                ' name.
                EFCP.RTFSFilename = tbUserRTFilename.Text
            End If

            Refreshlist()
        Catch ex As Exception
            xeaLogger.reportException("List of RT Form Definitions exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Clears columns and items first, so each call rebuilds the list from nothing. The width is
    ''' split into 11 units, given 4, 4 and 3 to the columns; a 440 pixel list gives units of 40 and
    ''' widths 160, 160 and 120.
    ''' </summary>
    Public Sub init_lv(ByVal plv As ListView)
        Try
            ' initialise the listview
            plv.Columns.Clear()
            plv.Items.Clear()

            plv.Visible = True
            plv.View = View.Details

            plv.GridLines = True

            'Add the columns
            Dim tColSize As Integer
            Dim TColumnHeader As ColumnHeader

            ' Dividing gives a Double, which Convert.ToInt32 rounds to the nearest integer, so
            ' 500/11 = 45.45 becomes 45.
            tColSize = Convert.ToInt32(plv.Width / 11)

            TColumnHeader = plv.Columns.Add("Form Name")
            TColumnHeader.Width = 4 * tColSize

            TColumnHeader = plv.Columns.Add("Element Type")
            TColumnHeader.Width = 4 * tColSize

            TColumnHeader = plv.Columns.Add("Stereotypes")
            TColumnHeader.Width = 3 * tColSize
        Catch ex As Exception
            xeaLogger.reportException("Manage form definitions - List profiles exception ", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Produces one row per definition in EFCP.RTFS.FDs, with its name in the first column.
    ''' </summary>
    Private Sub Refreshlist(Optional ByVal DID As Integer = 0)
        Try
            init_lv(lvFDs)

            Dim item As ListViewItem
            For Each fd As FormDefinition In EFCP.RTFS.FDs
                item = lvFDs.Items.Add(fd.Name)
                ' Definitions with no MDG or with "EA Core Elements" show their element type and
                ' stereotypes. Any other MDG shows "MDG::stereotype" in the second column instead.
                If (fd.MDG = "") Or (fd.MDG = "EA Core Elements") Then
                    item.SubItems.Add(fd.FormEAItemType)

                    ' An empty stereotype CSV is shown as "<All>".
                    If CSVArrayListConversion.convertArrayListIntoCSV(fd.Stereotypes) = "" Then
                        item.SubItems.Add("<All>")
                    Else
                        item.SubItems.Add(CSVArrayListConversion.convertArrayListIntoCSV(fd.Stereotypes))
                    End If
                Else
                    item.SubItems.Add(fd.MDG + "::" + fd.MDGStereotype)
                    ' The blank third cell keeps these rows at three cells, matching the three
                    ' columns.
                    item.SubItems.Add("")
                End If


            Next
        Catch ex As Exception
            xeaLogger.reportException("List RT Form definitions - refresh definition list exception", ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Because sortColumn starts at -1, the first click on any column counts as a new column and
    ''' sorts ascending. Further clicks on the same column flip between ascending and descending.
    ''' </summary>
    Private Sub lvFDs_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvFDs.ColumnClick
        'Manage sort column
        Try
            ' Determine whether the column is the same as the last column clicked.
            If e.Column <> sortColumn Then
                ' Set the sort column to the new column.
                sortColumn = e.Column
                ' Set the sort order to ascending by default.
                lvFDs.Sorting = SortOrder.Ascending
            Else
                ' Determine what the last sort order was and change it.
                If lvFDs.Sorting = SortOrder.Ascending Then
                    lvFDs.Sorting = SortOrder.Descending
                Else
                    lvFDs.Sorting = SortOrder.Ascending
                End If
            End If


            ' Setting ListViewItemSorter makes the ListView sort again, so the new comparer's
            ' order for e.Column is what the user finally sees.
            lvFDs.Sort()
            ' Create a comparer.
            lvFDs.ListViewItemSorter = New ListViewItemComparer(e.Column, _
                 lvFDs.Sorting)
        Catch ex As Exception
            xeaLogger.reportException("Manage form definitions  - Listview sort exception", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Rescales the columns to equal widths: width/12 units, four each. A 600 pixel list gives 50
    ''' and three columns of 200. Nothing changes while the list is empty or has fewer than three
    ''' columns.
    ''' </summary>
    Private Sub lvFormDefinitions_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvFDs.SizeChanged
        Try

            ' Compares the exact runtime type name, so a class derived from ListView would not
            ' match.
            If sender.GetType().Name = "ListView" Then
                Dim tLBX As ListView = CType(sender, ListView)

                If tLBX.Items.Count > 0 Then
                    Dim twidth As Integer
                    twidth = tLBX.Width
                    Dim tColSize As Integer
                    tColSize = tLBX.Width
                    tColSize = Convert.ToInt32(tColSize / 12)
                    If tLBX.Columns.Count >= 3 Then

                        tLBX.Columns(0).Width = 4 * (tColSize)
                        tLBX.Columns(1).Width = 4 * (tColSize)
                        tLBX.Columns(2).Width = 4 * (tColSize)

                    End If
                End If
            End If
        Catch ex As InvalidCastException
            ' The exception text is passed as the message, with an empty detail string.
            xeaLogger.reportException(ex.ToString, "")

        Catch ex As Exception
            xeaLogger.reportException("List of form definitions - SizeChanged exception", ex.ToString)

        End Try
    End Sub

    ''' <summary>
    ''' Reloads from the current file name, then replaces the stored name with the one LoadFDs
    ''' returns.
    ''' </summary>
    Private Sub btLoadUserRTFDFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btLoadUserRTFDFilename.Click
        Try
            'load form definitions from file
            EFCP.RTFSFilename = EFCP.RTFS.LoadFDs(EFCP.RTFSFilename, False, "Load Run Time Form Definitions File", True)

            ' Refreshes only when AccessRTFilename is non-empty; otherwise a failure message is
            ' logged.
            If EFCP.AccessRTFilename <> "" Then
                ' if new file has been installed then refresh the list of the form definitions.
                Refreshlist()
            Else
                xeaLogger.write("Failed to open run time FD file", PririLia.xeaLogger.XEALogLevel.MessagesMost, "")
            End If
        Catch ex As Exception
            xeaLogger.reportException("List of form definitions - btLoadUserRTFDFilename exception", ex.ToString)
        End Try
    End Sub

    Private Sub btSetRTFDFilename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSetRTFDFilename.Click
        Try
            ' this select a libary file name for form definitions
            Using ofd As OpenFileDialog = New OpenFileDialog
                ' RestoreDirectory puts the working directory back after browsing.
                ofd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.MyDocuments
                ofd.FilterIndex = 1

                If eaForms.OperatingMode = eaFormslibrary.eaFormsOperatingModes.Modes.CE Then
                    ofd.FilterIndex = 1
                End If

                ofd.RestoreDirectory = True
                ofd.Title = "Set Run Time Form Definitions library file"
                ofd.FileName = EFCP.RTFSFilename
                ofd.AddExtension = True
                ofd.CheckFileExists = True
                ofd.ValidateNames = True
                ofd.AutoUpgradeEnabled = False
                ' Cancelling leaves the filename, the loaded definitions and the label unchanged.
                If ofd.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub

                ' FileName starts as the current file name. After Cancel nothing is reloaded.
                If ofd.FileName <> "" Then

                    ' Only an existing file updates the text box and the stored name and triggers
                    ' a reload.
                    If FileFunctions.checkFileExist(ofd.FileName) Then
                        tbUserRTFilename.Text = ofd.FileName
                        EFCP.RTFSFilename = ofd.FileName

                        ' Persists the application's My.Settings before the new definitions are
                        ' loaded.
                        My.Settings.Save()

                        'load form definitions from file
                        'clear out any in memory definitions
                        EFCP.RTFS.clear()
                        EFCP.RTFSFilename = EFCP.RTFS.LoadFDs(EFCP.RTFSFilename, False, "Load Run Time Form Definitions File", True)

                        If EFCP.AccessRTFilename <> "" Then
                            ' if new file has been installed then refresh the list of the form definitions.
                            Refreshlist()
                        Else
                            xeaLogger.write("Failed to open run time FD file", PririLia.xeaLogger.XEALogLevel.MessagesMost, "")
                        End If
                    Else
                        ' The warning goes into the filename box itself, and EFCP.RTFSFilename
                        ' keeps its old value.
                        tbUserRTFilename.Text = "File does not exist - please select a suitable file"
                    End If
                Else
                    xeaLogger.write("Failed to open run time FD file", PririLia.xeaLogger.XEALogLevel.MessagesMost, "")
                End If

                ' if a new library has been selected, remove the indication that the default FD file is being used
                If ofd.FileName <> "" Then
                    lbDefaultRTFDFilename.Visible = False
                End If

            End Using
        Catch ex As Exception
            xeaLogger.reportException("List of form definitions - btSetRTFDFilename exception", ex.ToString)
        End Try
    End Sub
   
End Class
End Namespace
