' Opens a generated form for an EA item in a new repository tab. createEAForm picks a form
' definition: the one passed in, then the user's, then a generic one when EnableGeneric is set. It
' then constructs FG_Tab, which stores the definition in the global eaf_FD, adds an FG_TabControl
' tab, fills it through Tab_Generator and wires the panel's events back here. Close requests
' remove the tab, and next-form requests go to a new FG_Controller. The global FG_FormDepth is
' shared: its current value goes into the tab name, then Tab_Generator increments it to make the
' panel's PID.
Imports eaFormsCE.FGController

Public Class FG_Tab
    Private _eaTab As FG_TabControl = Nothing

    Friend Const cReadOnly = "ReadOnly "


    ''' <summary>
    ''' Returns False when the item is null, no definition is found or an exception escapes;
    ''' otherwise the constructor runs and True is returned.
    ''' </summary>
    Friend Shared Function createEAForm(ByVal pEAItem As VelriNex.xeaObject.I_xeaObject, Optional ByVal FD As eaFormslibrary.FormDefinitions.FormDefinition = Nothing) As Boolean
        Try
            If pEAItem Is Nothing Then Return (False)
            If FD Is Nothing Then FD = eaFormslibrary.RTFS.getUserFormDefinition(pEAItem)
            If FD Is Nothing And My.Settings.EnableGeneric Then
                FD = eaFormslibrary.RTFS.getGenericFormDefinition(pEAItem.xeaType)
            End If
            If FD Is Nothing Then
                PririLia.xeaLogger.DebugWrite("No form definition")
                Return (False)
            End If
            ' Then open the form definition over the top
            Dim FG As New FG_Tab(pEAItem, FD)
            Return (True)
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return (False)
    End Function

    Private Sub New(ByRef pEAItem As VelriNex.xeaObject.I_xeaObject, ByVal pFormDefinition As eaFormslibrary.FormDefinitions.FormDefinition)
        Dim name As String

        If pEAItem Is Nothing Or pFormDefinition Is Nothing Then Exit Sub

        ' Add the FD to the eaFormslibrary object so that it is global to the program

        eaFormslibrary.eaf_FD = pFormDefinition
        Dim lockAppend As String = ""

        If pEAItem.xeaType = VelriNex.xeaObject.xeaObjectType.element Then
            Dim EAElement As EA.Element = pEAItem.EAItemObject
            If EAElement.Locked Then lockAppend = "- LOCKED"
        End If

        ' For EAName Pump at depth 3 on a locked element this gives Pump_3- LOCKED; the depth is
        ' read before Tab_Generator increments it.
        name = pEAItem.EAName & "_" & eaFormslibrary.FG_FormDepth.ToString & lockAppend

        ' If the item's ID is already registered for an open panel the name gets a prefix, e.g.
        ' ReadOnly Pump_3; the same check result is passed to the new FG_Panel.
        If FG_Controller.CheckIfInPanelDictionary(pEAItem.EAID) Then
            name = cReadOnly & name
        End If

        ' The tab name is stored on the control because RemoveTab looks tabs up by that name.
        _eaTab = eaFormslibrary.eaf_Repository.AddTab(name, "eaFormsCE.FGController.FG_TabControl")
        _eaTab.FGTC_TabName = name


        System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
        ' On failure the half-built tab is undone: its panel is disposed if one exists, the tab is
        ' removed, the cursor is restored and no handlers are attached.
        If Not Tab_Generator(_eaTab, pEAItem, eaFormslibrary.eaf_FD) Then
            _eaTab.closeTab(False)
            eaFormslibrary.eaf_Repository.RemoveTab((_eaTab.FGTC_TabName))
            System.Windows.Forms.Cursor.Current = Windows.Forms.Cursors.Default
            Exit Sub

        End If

        ' Add events
        AddHandler _eaTab.FGTC_Panel.DisposePanelID, AddressOf FG_Controller.RemovePanelID
        AddHandler _eaTab.FGTC_Panel.CloseContainer, AddressOf closeTab
        AddHandler _eaTab.FGTC_Panel.RequestNexteaFormByName, AddressOf NextTabByNameRequest
        AddHandler _eaTab.FGTC_Panel.RequestNextElementeaFormByEAItem, AddressOf NextElementTabByEAItemRequest

        ' Set up the tab title

        If pEAItem.xeaType = VelriNex.xeaObject.xeaObjectType.element Then
            Dim pElement As EA.Element = pEAItem.EAItemObject
            Dim title As String
            If eaFormslibrary.eaf_FD.FormEAItemType = "Package" Then
                title = "Displaying information for Package: '"
            Else
                title = "Displaying information for Element: '"
            End If
            title &= pEAItem.EAName & "'"
            If pElement.PackageID <> 0 Then
                title &= ", in Package: " & eaFormslibrary.eaf_Repository.GetPackageByID(pElement.PackageID).Name
            End If
            ' Date and time parts are joined without padding, so a minute of 7 shows as 7.
            title &= ", using Form Definition: " & eaFormslibrary.eaf_FD.Name & ", Last modified: " & pElement.Modified.Day & "/" & pElement.Modified.Month & "/" & pElement.Modified.Year & " " & pElement.Modified.Hour & ":" & pElement.Modified.Minute & ":" & pElement.Modified.Second
            _eaTab.Text = title
        ElseIf pEAItem.xeaType = VelriNex.xeaObject.xeaObjectType.connector Then
            Dim pConnector As EA.Connector = pEAItem.EAItemObject
            Dim title As String = pEAItem.EAName & "'" & ", using Form Definition: " & eaFormslibrary.eaf_FD.Name
            _eaTab.Text = title
        End If

    End Sub

    Private Sub NextTabByNameRequest(ByVal pid As UInt32, ByRef pEAItem As VelriNex.xeaObject.I_xeaObject, ByVal pFormname As String)
        Try
            ' Requests carrying another panel's ID are logged and ignored.
            If pid <> _eaTab.myID Then       ' Had it come from a different tab ?
                PririLia.xeaLogger.DebugWrite("NextFormByNameRequest - ID mismatch")
            Else
                If Not pEAItem Is Nothing Then
                    If pFormname <> "" Then     ' Don't bother looking for a blank form name
                        ' The named definition replaces the global eaf_FD before FG_Controller
                        ' handles the request with it.
                        eaFormslibrary.eaf_FD = eaFormslibrary.RTFS.getFDUsingName(pFormname, pEAItem.EAItemObject.Type, pEAItem.EAStereotype)
                        Dim FG As New FG_Controller
                        FG.HandleRequest(pEAItem, True, eaFormslibrary.eaf_FD)
                    End If
                End If
            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    Private Sub NextElementTabByEAItemRequest(ByVal pid As UInt32, ByRef pEAItem As VelriNex.xeaObject.I_xeaObject, ByVal pGeneric As Boolean)
        ' Called by an element within a form, when a new element window is to be displayed
        ' If pEAItem is already shown in a window, then don't create a new one.
        ' If it is not being shown then see if we can find a form to show it in
        Try
            Dim FG As New FG_Controller
            FG.HandleRequest(pEAItem, False, Nothing)
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Handler for the panel's CloseContainer event; the panel's parent must be an FG_TabControl,
    ''' otherwise the cast throws and is logged.
    ''' </summary>
    Private Sub closeTab(ByVal pPanel As eaFormsGenerator.FGPanel.FG_Panel)
        Try
            ' this is the event handler for the FGTC_Panel closecontainer event
            Dim FGTC As FG_TabControl = pPanel.Parent
            If Not FGTC Is Nothing Then
                ' The name is read before the control is disposed and then used to remove the tab;
                ' an empty name skips the removal.
                Dim strTabName As String = FGTC.FGTC_TabName
                FGTC.closeTab(True)
                FGTC.Dispose()  ' Prevent memory leak !
                If strTabName <> "" Then eaFormslibrary.eaf_Repository.RemoveTab(strTabName)

            End If
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub


    ''' <summary>
    ''' Configures the tab control, builds the panel that holds the form, then assigns the panel ID
    ''' and registers it with FG_Controller; returns False if any step throws.
    ''' </summary>
    Private Function Tab_Generator(ByRef pTabControl As FG_TabControl, ByRef pEAItem As VelriNex.xeaObject.I_xeaObject, ByVal pFormDefinition As eaFormslibrary.FormDefinitions.FormDefinition) As Boolean
        ' Generate a form based on the loaded form definitions, the sparx EA object and various user requested criteria
        Try
            pTabControl.Text = pFormDefinition.Name
            pTabControl.Name = pFormDefinition.Name

            pTabControl.AutoScroll = True
            pTabControl.AutoSizeMode = AutoSizeMode.GrowAndShrink
            pTabControl.AutoScroll = False

            pTabControl.TabIndex = 9999
            pTabControl.AutoScaleMode = AutoScaleMode.None

            ' Add a fg_panel as the main container for this form

            pTabControl.FGTC_Panel = New eaFormsGenerator.FGPanel.FG_Panel(pEAItem, pFormDefinition, My.Settings.EnableToolTips, eaFormsDialogs.configuredProgramsDictionary.g, FG_Controller.CheckIfInPanelDictionary(pEAItem.EAID))
            pTabControl.FGTC_Panel.FG_Panel_ParentType = eaFormsGenerator.FGPanel.FG_Panel.PanelType.Tab
            pTabControl.FGTC_Panel.Size = pTabControl.Size
            pTabControl.Controls.Add(pTabControl.FGTC_Panel)

            ' Incrementing first makes the PID the new depth, e.g. depth 3 gives PID 4, which also
            ' becomes the tab's myID.
            eaFormslibrary.FG_FormDepth += 1


            pTabControl.FGTC_Panel.PID = eaFormslibrary.FG_FormDepth
            pTabControl.myID = pTabControl.FGTC_Panel.PID

            ' This registration is what later makes CheckIfInPanelDictionary true for this item.
            FG_Controller.AddPanel(pTabControl.FGTC_Panel.PID, pEAItem.EAID, FG_PanelInfo.PanelContainer.Tab)

            Return (True)

        Catch ex As Exception
            PririLia.xeaLogger.reportException("Form Generator outer exception ", ex.ToString)
        End Try
        Return (False)
    End Function

End Class
