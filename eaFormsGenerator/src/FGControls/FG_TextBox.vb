' Shows one field of the panel's EA item (an element or diagram) in an editable text box and
' writes the edited text back. The constructor takes position, look and starting text from a
' TextBoxProperties record. updateElement writes the text to the item, and refreshControl reloads
' it. When the box is bound to "element.Genfile", double-clicking or right-clicking opens that
' file, either with a program configured for its extension or with the Windows association. Date
' tagged values get an "Enter date" menu instead. The mouse-down handler stores the file path and
' chosen program in the filename and defaultProgram fields, and the menu handlers read them later.
#Region "Imports"

Imports EA
Imports System.Windows.Forms
Imports eaFormsGenerator.FGControls.ControlSupportFunctions
Imports eaFormslibrary.ControlProperties
Imports VelriNex.util
Imports VelriNex.xeaObject
Imports eaFormslibrary.support
Imports eaFormsGenerator.FGPanel
Imports System.IO
Imports eaFormsGenerator.FGGadgets
Imports System.Collections.Generic
Imports System.Diagnostics
Imports VelriNex
Imports eaFormslibrary

#End Region


Namespace FGControls
Friend Class FG_TextBox
    Inherits TextBox
    Implements I_FG_Control
    ''' <summary>
    ''' Copied from the properties' Mandatory flag; when set, updateElement refuses an empty box.
    ''' </summary>
    Public ManFlag As Boolean = False
    Public Shadows Property myCD As TextBoxProperties
    ''' <summary>
    ''' Hides the base Name so it can implement the interface member; the constructor sets this and
    ''' MyBase.Name to the same value.
    ''' </summary>
    Public Shadows Property Name As String = "myNAME" Implements I_FG_Control.Name
    Friend Sub dispose() Implements I_FG_Control.dispose
        MyBase.Dispose()
    End Sub
#Region "Variables"
    ''' <summary>
    ''' Maps a file extension without its dot (for example "txt"), or "*" as a fallback, to the path
    ''' of a program to launch. The constructor replaces this with the caller's dictionary, which
    ''' may be Nothing, so every lookup checks for Nothing first.
    ''' </summary>
    Private myConfiguredPrograms As New Dictionary(Of String, String)
    Private myPanel As FG_Panel = Nothing
    Private _MandatoryNotEntered As Boolean = False
    Private Change As Boolean = False
    ''' <summary>
    ''' Path captured by the last right mouse press; the context menu handlers open this path, not
    ''' the text at the time of the click.
    ''' </summary>
    Private filename As String = ""
    Private mnuContextMenu As System.Windows.Forms.ContextMenu
    ''' <summary>
    ''' Program chosen for the current extension; it is written by the mouse and double-click
    ''' handlers and read by RunProgram.
    ''' </summary>
    Private defaultProgram As String = ""

    Const cMnuDate = "Enter date"
#End Region
    ''' <summary>
    ''' Any exception is logged and swallowed, so a failure leaves the control only partly
    ''' configured instead of stopping the form build.
    ''' </summary>
    Friend Sub New(ByRef pPanel As Panel, pCD As TextBoxProperties, ByRef pToolTip As ToolTip, Optional pConfiguredPrograms As Dictionary(Of String, String) = Nothing)
        Try


            myCD = pCD
            myConfiguredPrograms = pConfiguredPrograms
            myPanel = pPanel

            Me.AutoSize = pCD.autosize

            ' Multiline is switched on so the configured height applies; a single-line box would
            ' keep its font height.
            Me.Multiline = True
            Me.Location = New Point(pCD.x, pCD.y)
            Me.Size = New Size(pCD.width, pCD.height)
            ' CheckMinSize can enlarge the configured size; the anchor and border are applied
            ' after it.
            Me.Size = CheckMinSize(Me.Size)
            Me.Anchor = eaFormslibrary.support.ControlSupport.setAnchorValue(pCD.anchor)
            Me.BorderStyle = getBorderStyleInControl(pCD.BorderStyle)

            'backcolor can be transparent
            If util.ColourConversions.isColourTransparent(pCD.BackColor) Then
                ' Transparent colours need this style before WinForms accepts them as BackColor;
                ' the configured colour is then set with its own alpha.
                Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
                Me.BackColor = Color.Transparent
                Me.BackColor = pCD.BackColor
            Else
                ' FromArgb with 255 forces full opacity, whatever alpha the stored colour has; the
                ' fore colour below is treated the same way.
                Me.BackColor = Color.FromArgb(255, pCD.BackColor)
            End If
            Me.Enabled = pCD.enabled
            Me.Font = pCD.Font
            Me.ForeColor = Color.FromArgb(255, pCD.ForeColor)
            Me.TabIndex = pCD.taborder
            Me.ReadOnly = pCD.isReadOnly
            ' A locked panel overrides the configured ReadOnly flag, so nothing in the box can be
            ' edited.
            If myPanel.LockedItem Then Me.ReadOnly = True
            MyBase.Name = pCD.name
            Name = pCD.name
            ManFlag = pCD.Mandatory
            If pCD.Datasource = "element.Name" Then
                ' The element name is kept to a single line.
                Me.Multiline = False
            End If

            'Fill the textbox
            If pCD.Datasource = "" And pCD.DefaultValue <> "" Then 'text is about to be entered and a starin value is proposed  - just print it
                ' An unbound box with a default value just shows that value; a bound box ignores
                ' DefaultValue except in the linked package case.
                Me.Text = pCD.DefaultValue
            Else
                ' Item types other than element and connector leave the box empty.
                Select Case myPanel.EAItem.xeaType  'now the datasource  determins the value
                    Case xeaObject.xeaObjectType.ElementItemType
                        ' For this source, DefaultValue must hold a valid GUID; the box then shows
                        ' the status of the package with that GUID.
                        If pCD.Datasource = "Linked package status" AndAlso EAUtil.EAObjectChecks.ValidObjectGUID(EFCP.eaf_Repository, myCD.DefaultValue) Then
                            Me.Text = EFCP.eaf_Repository.GetElementByGuid(myCD.DefaultValue).Status
                        Else
                            Me.Text = myPanel.EAItem.getValue(EFCP.eaf_Repository, myCD.Datasource)
                        End If
                    Case xeaObject.xeaObjectType.DiagramItemType
                        Me.Text = myPanel.EAItem.getValue(EFCP.eaf_Repository, myCD.Datasource)
                End Select
            End If
            Me.TextAlign = eaFormslibrary.support.ControlSupport.getTextAlign(pCD.TextAlign)
            If pToolTip IsNot Nothing Then pToolTip.SetToolTip(Me, myCD.tooltip)

            AddHandler Me.DoubleClick, AddressOf TextBoxDoubleClickEvents
            AddHandler Me.MouseDown, AddressOf TextBoxMouseDownEvents
        Catch ex As Exception
            ' Both double-click and mouse-down handlers are attached only if construction gets
            ' this far without an exception.
            PririLia.xeaLogger.reportException("New FG_TextBox exception", ex.ToString)
        End Try
    End Sub
#Region "Update element"
    Friend Function updateElement() As Boolean Implements I_FG_Control.UpdateElement
        Try
            ' A locked item is never written, yet this reports success, so the caller does not
            ' treat the box as failed.
            If myPanel.LockedItem Then Return True
            If ManFlag = True And Me.Text = "" Then
                ' Sets the flag the caller reads through MandatoryNotEntered; it is never reset
                ' here, so it stays True after a later successful save.
                MandatoryNotEntered = True
                Return False
            End If

            ' Returns whatever setValue reports; the final False argument is passed through
            ' unchanged. An exception falls through to the False below.
            Return myPanel.EAItem.setValue(EFCP.eaf_Repository, myCD.Datasource, Me.Text, False)

        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function
    Public Property MandatoryNotEntered() As Boolean Implements I_FG_Control.MandatoryNotEntered
        Get
            Return _MandatoryNotEntered
        End Get
        Set(ByVal value As Boolean)
            _MandatoryNotEntered = value
        End Set
    End Property
#End Region
    Friend Sub refreshControl() Implements I_FG_Control.RefreshControl
        Try
            If myPanel.LockedItem Then Me.ReadOnly = True
            ' Overwrites any unsaved edits with the item's current value for this data source.
            Me.Text = myPanel.EAItem.getValue(EFCP.eaf_Repository, myCD.Datasource)
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Sub Textbox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
        Try
            Change = True
            ' With AutoSize on, the box is resized to the text measured in its font, rounded to
            ' whole pixels; for example, a measurement of 120.6 by 15.4 gives 121 by 15.
            If Me.AutoSize Then
                Dim textBoxText As New SizeF
                Dim textBoxFont As Font = Me.Font
                Using graphicObj As Graphics = Me.CreateGraphics()
                    textBoxText = graphicObj.MeasureString(Me.Text, textBoxFont)
                End Using
                Me.Width = CInt(Math.Round(textBoxText.Width, 0))
                Me.Height = CInt(Math.Round(textBoxText.Height, 0))
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("FG_TextBox Textbox_TextChanged exception", ex.ToString)
        End Try

    End Sub
    Private Sub TextBoxDoubleClickEvents(ByVal sender As Object, ByVal e As EventArgs)
        Try
            ' sender is late-bound, so name and text are read without a cast; only a box bound to
            ' "element.Genfile" reacts to double-click.
            If sender.name = "element.Genfile" Then  'this starts a file in the assigned window program if it is  file(path) and this file exists
                Dim txtb As FG_TextBox = CType(sender, FG_TextBox)
                'in the sender object we don't get the actual content of the textbox (.text) but the 
                'original assigned value. We, however, want the actual displayed value to see if this file exists.
                Dim aFilenamePath As String = sender.text
                Dim fileExtension As String
                If aFilenamePath <> "" And FileFunctions.checkFileExist(aFilenamePath) Then
                    If Not myConfiguredPrograms Is Nothing Then
                        fileExtension = Path.GetExtension(aFilenamePath)
                        ' Drops the leading dot, so ".txt" becomes "txt" to match the dictionary
                        ' keys.
                        If fileExtension.Length > 1 Then fileExtension = fileExtension.Substring(1, fileExtension.Length - 1)

                        If myConfiguredPrograms.ContainsKey(fileExtension) = True Then ' extension is configured
                            defaultProgram = myConfiguredPrograms(fileExtension)
                            ' The path is wrapped in quotes so that a path with spaces reaches the
                            ' program as one argument.
                            Process.Start(defaultProgram, """" & aFilenamePath & """")
                        Else
                            ' An unconfigured extension goes to the shell association; the "*"
                            ' fallback is not consulted in this branch.
                            openGenFileFile(aFilenamePath)  ' this opens it with the default
                        End If
                    Else
                        openGenFileFile(aFilenamePath)  ' this opens it with the default
                    End If
                Else
                    ' An empty path, or a path to a missing file, opens a browse dialog instead.
                    Dim myFileDialog As New OpenFileDialog()
                    Dim dirPath As String = My.Computer.FileSystem.SpecialDirectories.MyDocuments

                    myFileDialog.InitialDirectory = dirPath
                    myFileDialog.Filter = "txt files (*.txt)|*.txt|All files (*.*)|*.*"
                    myFileDialog.FilterIndex = 2
                    myFileDialog.FileName = "Browse and select or type your file name"
                    myFileDialog.RestoreDirectory = True
                    ' With CheckFileExists off, the user can type a new name; the file is then
                    ' created empty below.
                    myFileDialog.CheckFileExists = False

                    If myFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        txtb.Text = myFileDialog.FileName
                        txtb.Refresh()
                        If Not FileFunctions.checkFileExist(myFileDialog.FileName) Then
                            txtb.Text = myFileDialog.FileName
                            txtb.Refresh()
                            ' Dispose releases the handle right away so the program launched next
                            ' can open the file.
                            File.Create(myFileDialog.FileName).Dispose()
                        End If
                        aFilenamePath = myFileDialog.FileName
                        fileExtension = Path.GetExtension(aFilenamePath)
                        If fileExtension.Length > 1 Then fileExtension = fileExtension.Substring(1, fileExtension.Length - 1)
                        defaultProgram = ""
                        If myConfiguredPrograms IsNot Nothing Then
                            If myConfiguredPrograms.ContainsKey(fileExtension) Then defaultProgram = myConfiguredPrograms(fileExtension)
                            ' If the extension has no entry, the "*" entry is used; if neither
                            ' exists, the file is chosen and created but not opened.
                            If defaultProgram = "" AndAlso myConfiguredPrograms.ContainsKey("*") Then
                                defaultProgram = myConfiguredPrograms("*")
                            End If
                        End If
                        If defaultProgram <> "" Then Process.Start(defaultProgram, """" & aFilenamePath & """")
                    End If

                End If
            End If

        Catch ex As Exception
            PririLia.xeaLogger.reportException("Text box double click event exception", ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the file through the shell so Windows picks the associated program. It returns True
    ''' even when the file is missing, and False only when an exception is caught.
    ''' </summary>
    Private Function openGenFileFile(filename As String)
        Try
            If FileFunctions.checkFileExist(filename) Then
                Dim startInfo As New ProcessStartInfo()
                With startInfo
                    .FileName = filename
                    .UseShellExecute = True
                End With
                Process.Start(startInfo)
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Text box double click event exception", ex.ToString)
            Return False
        End Try
        Return True
    End Function
    Protected Sub TextBoxMouseDownEvents(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Cleared on every mouse press, so a stale path cannot be reopened after the box is
            ' emptied.
            filename = ""

            If (e.Button = Windows.Forms.MouseButtons.Right) Then
                ' Date tagged values get only the date menu, which is shown at once at the click
                ' point; read-only or locked boxes get no menu.
                If isDateTag(myCD.Datasource) Then
                    If myCD.isReadOnly Then Exit Sub
                    Dim cnmMnu = New ContextMenu
                    If Not myPanel.LockedItem Then

                        Dim MnuInsertDate As MenuItem = New MenuItem(cMnuDate)
                        cnmMnu.MenuItems.Add(MnuInsertDate)
                        AddHandler MnuInsertDate.Click, AddressOf setDate
                        cnmMnu.Show(sender, New Point(e.Location.X, e.Location.Y))
                    End If
                    Exit Sub
                End If

                filename = sender.text
                If filename = "" Or sender.name <> "element.Genfile" Then Exit Sub
                If FileFunctions.checkFileExist(filename) Then
                    Dim fileExtension As String = Path.GetExtension(filename)
                    If fileExtension.Length > 1 Then
                        fileExtension = fileExtension.Substring(1, fileExtension.Length - 1)
                    Else
                        ' A file with no extension is looked up under "*"; here, unlike the
                        ' double-click path, "*" is not a fallback for an unknown extension.
                        fileExtension = "*"
                    End If
                    defaultProgram = ""
                    If Not myConfiguredPrograms Is Nothing Then
                        If myConfiguredPrograms.ContainsKey(fileExtension) = True Then defaultProgram = myConfiguredPrograms(fileExtension)
                    End If
                    ' The menu is rebuilt on each right press so that its entries match the
                    ' current file and program.
                    addContextMenu(sender)
                End If
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Text box mouse click event exception", ex.ToString)
        End Try
    End Sub
    Private Sub addContextMenu(sender As Object)
        Try
            ' The new menu is attached before the old one is disposed, so the control is never
            ' left pointing at a disposed menu.
            Dim oldContextMenu As System.Windows.Forms.ContextMenu = sender.ContextMenu
            mnuContextMenu = New System.Windows.Forms.ContextMenu()
            sender.ContextMenu = mnuContextMenu
            If oldContextMenu IsNot Nothing Then oldContextMenu.Dispose()
            Dim openWindowsProg As New MenuItem("&Open using windows associated program")
            openWindowsProg.Enabled = True
            mnuContextMenu.MenuItems.Clear()
            mnuContextMenu.MenuItems.Add(openWindowsProg)
            If defaultProgram <> "" Then
                ' The menu label uses the program's file name without its folder or extension; for
                ' example, C:\Tools\edit.exe gives "Open with edit".
                Dim OpenWithMyProg As New MenuItem("&Open with " & Path.GetFileNameWithoutExtension(defaultProgram))
                OpenWithMyProg.Enabled = True
                mnuContextMenu.MenuItems.Add((OpenWithMyProg))
                AddHandler OpenWithMyProg.Click, AddressOf RunProgram
            End If
            AddHandler openWindowsProg.Click, AddressOf OpenWithWindowsProgram
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Manage form definitions - addContextMenu", ex.ToString)
        End Try

    End Sub
    Private Sub OpenWithWindowsProgram()
        Try
            openGenFileFile(filename)
        Catch ex As Exception
            PririLia.xeaLogger.reportException("OpenWithWindowsProgram context menu edit form exception ", ex.ToString)
        End Try
    End Sub
    Private Sub OpenWithNPP()
        Try
            Process.Start("notepad++.exe", filename)
        Catch ex As Exception
            PririLia.xeaLogger.reportException("OpenWittNPP - context menu edit form exception ", ex.ToString)
        End Try
    End Sub
    Private Sub RunProgram()
        Try
            Process.Start(defaultProgram, """" & filename & """")
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Open configured program - context menu edit form exception ", ex.ToString)
        End Try
    End Sub
    Private Sub Runfile()
        Try
            Process.Start(filename)
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Run file - context menu edit form exception ", ex.ToString)
        End Try
    End Sub
    Private Sub setDate()
        Try
            ' The date dialog starts from the current text, and the box changes only when the
            ' dialog returns a non-Nothing date.
            Dim newDate As New frmDate(Text)
            newDate.ShowDialog()
            Dim aDate As String = newDate.currentDate
            If aDate IsNot Nothing Then Text = aDate
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
    Private Function isDateTag(tagName As Object) As Boolean
        Try
            If Not xeaTaggedValues.isTaggedValue(tagName) Then Return False
            For Each t As PropertyType In EFCP.eaf_Repository.PropertyTypes
                ' Repository tag definitions are matched by adding the "TV." prefix; a data source
                ' of "TV.ReviewDate" matches the tag "ReviewDate", and the tag counts as a date
                ' when its Detail contains "Type=Date".
                Dim fullTaggedValueName As String = "TV." + t.Tag
                If fullTaggedValueName = tagName Then
                    Dim detailText As String = (t.Detail)
                    Return detailText.Contains("Type=Date")
                End If
            Next
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function

End Class
End Namespace
