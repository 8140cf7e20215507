' Connects eaForms to the EA host through the callbacks the host invokes: EA_Connect at start-up,
' EA_FileOpen and EA_FileClose per model, context and diagram events, menu queries and clicks, and
' the post-new and double-click events. Handlers keep shared state in EFCP (the repository, the
' last selected package, element, diagram, connector, attribute and method, and the run-time form
' store RTFS), which later menu-state checks and form requests read back. Persistent switches live
' in My.Settings behind shared properties that save on every set. Every form request for an
' element, package or connector goes through eaForms_HandleRequest, which builds a new
' FG_Controller and returns its result. EA_Connect must create EFCP.RTFS before EA_FileOpen loads
' forms into it and EA_FileClose clears it, and EA_MenuClick relies on the menu location that the
' preceding EA_GetMenuState call recorded.
Imports VelriNex.xeaObject
Imports PririLia
Imports VelriNex
Imports eaFormslibrary
Imports eaFormsCE.eaFormsDialogs
Imports eaFormsCE.FGController
Imports eaFormsCE.Systemcheck

Partial Public Class eaForms
    Private fdesigner As eaFormsDesigner.FormDesigner
    Friend Shared ExampleFormController As FG_Controller

    ''' <summary>
    ''' Records which host menu was last queried. It stays notset until EA_GetMenuState first runs.
    ''' EA_MenuClick only separates tree from everything else, so main, diagram and notset all take
    ''' its shared branch.
    ''' </summary>
    Public Enum MenuLocation
        notset
        main
        tree
        diagram
    End Enum

    ''' <summary>
    ''' EA_MenuClick receives only the menu and item names, so it branches on this value, which
    ''' EA_GetMenuState sets when the host asks for menu state. Until the first state query it is
    ''' notset, which sends clicks to the non-tree branch.
    ''' </summary>
    Private myCurrentMenuLocation As eaForms.MenuLocation = eaForms.MenuLocation.notset
    ''' <summary>
    ''' Backed directly by the DebugWrite user setting, so a read returns the saved setting rather
    ''' than the logger's state. The setter persists the value at once and passes it to xeaLogger so
    ''' both stay in step.
    ''' </summary>
    Friend Shared Property DebugWrite As Boolean
        Get
            Return My.Settings.DebugWrite
        End Get
        Set(value As Boolean)
            My.Settings.DebugWrite = value
            My.Settings.Save()
            xeaLogger.EnableDebugWrite(value)

        End Set
    End Property
    ''' <summary>
    ''' Shared mode, defaulting to RunTime. EA_Connect and the settings menu reset it from the
    ''' RunTimeMode setting, and opening the designer switches it to Design. It is passed to the
    ''' form store and to the settings dialog.
    ''' </summary>
    Friend Shared OperatingMode As eaFormsOperatingModes.Modes = eaFormsOperatingModes.Modes.RunTime

    ''' <summary>
    ''' Always returns an empty string, whether the user declines the licence, an exception occurs
    ''' or set-up completes. Declining returns before first-run handling, configuration and
    ''' form-store creation, so none of those steps run on that connect.
    ''' </summary>
    Public Function EA_Connect(ByVal Repository As EA.Repository) As String
        Try

            ' Stored before anything else so that code reached from the later steps can get the
            ' repository through EFCP.
            eaFormslibrary.EFCP.eaf_Repository = Repository 'used in the formstore class
            ' The prompt appears only until it is accepted once. The accepted flag is saved, so
            ' later connects skip straight to first-run handling.
            If My.Settings.AcceptLicence = False Then
                Dim result As MsgBoxResult = eafMsgBox.say("This is a test release of eaForms Community Edition and should only be used with test data" + vbNewLine + "By installing the software you have accepted the license conditions." + vbNewLine + "Do you want to continue?", MsgBoxStyle.YesNo, MsgBoxStyle.Question)
                If result = MsgBoxResult.Yes Then
                    My.Settings.AcceptLicence = True
                    My.Settings.Save()
                Else
                    Return ""
                End If
            End If


            ' First-run defaults are applied before the configuration file is processed, so any
            ' user settings the configuration step writes are applied after those defaults.
            If My.Settings.FirstRun Then ProcessFirstRun()

            ' processConfigurationFile returns True only when a configuration file was actually
            ' applied, so the log line appears only in that case.
            If processConfigurationFile(Repository) Then xeaLogger.write("Configuration file used")
            ' The MDG limit and the operating mode are read from settings only after the
            ' configuration step, so any setting values saved during that step are the ones used
            ' here.
            MDG.MDGInformation.LimitMDGs = My.Settings.OnlyUseEnabledMDGs
            If My.Settings.RunTimeMode Then
                OperatingMode = eaFormsOperatingModes.Modes.RunTime
            Else
                OperatingMode = eaFormsOperatingModes.Modes.Design
            End If


            ' A new form store is built on every connect, in the mode chosen just above.
            ' EA_FileOpen later loads definitions into it and EA_FileClose clears it.
            EFCP.RTFS = New eaFormslibrary.FormStore.FS_FormStore(OperatingMode)
            ' The result of initialising user-provided forms is written back to the setting and
            ' saved, so the setting reflects the outcome of this session's initialisation.
            My.Settings.UserProvidedFormsEnabled = UserProvidedForms.Initialise
            My.Settings.Save()

        Catch ex As Exception
            ' Any failure in the connect sequence is only logged. The host still receives an empty
            ' string, and steps after the failing one do not run.
            xeaLogger.reportException("eaFormsAddIn - Exception in connect", ex.ToString)

        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Turns tracing on at full level with the log file off before FirstRunCheck.Run and the
    ''' first-time defaults run. The FirstRun flag is cleared and saved only at the end, so if
    ''' either call throws, the exception propagates to EA_Connect's handler, FirstRun stays True,
    ''' and the whole sequence is retried on the next connect.
    ''' </summary>
    Private Sub ProcessFirstRun()
        xeaLogger.TracingOn = True
        xeaLogger.TraceLevel = xeaLogger.XEALogLevel.xeaFullTrace
        xeaLogger.LogFileOn = False
        FirstRunCheck.Run()
        eaFormsDialogs.frmSettings.setDefaultsFirstTime()

        My.Settings.FirstRun = False
        My.Settings.Save()
    End Sub
    ''' <summary>
    ''' Re-stores the repository for the opened model and shows a wait cursor while run-time forms
    ''' load, but loads them only when the Autoload setting is on. A load failure is reported as an
    ''' application error, not an exception.
    ''' </summary>
    Public Sub EA_FileOpen(ByVal Repository As EA.Repository)

        Try
            eaFormslibrary.EFCP.eaf_Repository = Repository
            Cursor.Current = Cursors.WaitCursor
            If My.Settings.Autoload Then
                If Not loadRTForms(Repository) Then xeaLogger.reportApplicationError("Failed to load RT forms")
            End If
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            xeaLogger.reportException("eaFormsAddIn - file open Exception", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Passes the current run-time file name to LoadFDs and stores the name it returns. Success is
    ''' judged by EFCP.AccessRTFilename being non-empty, not by the returned name. On success every
    ''' loaded definition is made active and the function returns True. Otherwise the user is told,
    ''' the failure is logged, the remembered file name is cleared and the function returns False.
    ''' </summary>
    Private Function loadRTForms(ByVal pRepository As EA.Repository) As Boolean

        eaFormslibrary.EFCP.RTFSFilename = eaFormslibrary.EFCP.RTFS.LoadFDs(eaFormslibrary.EFCP.RTFSFilename,
                                                                            False,
                                                                            "Load Run Time Form Definitions",
                                                                            True)
        If Not eaFormslibrary.EFCP.AccessRTFilename = "" Then
            ' Every definition now in the store is marked active, including any already present
            ' before this load.
            For Each fd As eaFormslibrary.FormDefinitions.FormDefinition In eaFormslibrary.EFCP.RTFS.FDs
                fd.isActive = True
            Next
            Return True
        End If
        eafMsgBox.say("Failed to load run time form definitions from file :" + vbNewLine +
                      eaFormslibrary.EFCP.AccessRTFilename, MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation,
                      "Run time form definition file not found")
        xeaLogger.write("Failed to open run time FD file")
        ' Cleared so that the next load starts from an empty file name instead of retrying the one
        ' that failed.
        EFCP.RTFSFilename = ""
        Return False
    End Function

    ''' <summary>
    ''' Empties the form store when a model closes, so definitions from one model are not kept for
    ''' the next. If EFCP.RTFS is Nothing, for example because the licence was declined in
    ''' EA_Connect, the call throws and the exception is only logged.
    ''' </summary>
    Public Sub EA_FileClose(ByVal Repository As EA.Repository)

        Try
            eaFormslibrary.EFCP.RTFS.clear() ' reset the form store
        Catch ex As Exception
            xeaLogger.reportException("File close exception", ex.ToString())
        End Try

    End Sub
    ''' <summary>
    ''' The GUID and type are stored before the Try, so they update even when the lookup below
    ''' fails. CheckEAFormState reads them to enable menu items. Only the last* field matching the
    ''' new type is replaced. For example, selecting a connector after an element leaves
    ''' EFCP.lastElement still pointing at that element.
    ''' </summary>
    Public Sub EA_OnContextItemChanged(ByVal Repository As EA.Repository, ByVal GUID As String, ByVal ot As EA.ObjectType)
        EFCP.currentlySelectedObjectGUID = GUID
        EFCP.currentlySelectedObjectType = ot

        Try
            Select Case ot
                Case EA.ObjectType.otPackage
                    EFCP.lastPackage = Repository.GetPackageByGuid(GUID)

                Case EA.ObjectType.otElement
                    EFCP.lastElement = Repository.GetElementByGuid(GUID)

                Case EA.ObjectType.otDiagram
                    EFCP.lastDiagram = Repository.GetDiagramByGuid(GUID)

                Case EA.ObjectType.otConnector
                    EFCP.lastConnector = Repository.GetConnectorByGuid(GUID)

                Case EA.ObjectType.otAttribute
                    EFCP.lastAttribute = Repository.GetAttributeByGuid(GUID)

                Case EA.ObjectType.otMethod
                    EFCP.lastMethod = Repository.GetMethodByGuid(GUID)

            End Select
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' The first event property holds the new element's ID. When element interception is on, the
    ''' method returns whatever the form request returns. In every other case, including a missing
    ''' element, composites with composite interception off, or an exception, it returns False.
    ''' </summary>
    Public Function EA_OnPostNewElement(ByVal Repository As EA.Repository, ByVal Info As EA.EventProperties) As Boolean
        Dim eaFormsElement As EA.Element

        Try
            Dim ID As Integer = Info.Get(0).Value
            eaFormsElement = Repository.GetElementByID(ID)
            ' Unlike the double-click handler, this path never asks the first-time question. It
            ' acts only if element interception has already been enabled.
            If InterceptElement Then

                If eaFormsElement Is Nothing Then Return False
                Dim eaFormsObject As xeaObject.xeaElement = New xeaObject.xeaElement(eaFormsElement)
                If eaFormsElement.ObjectType = EA.ObjectType.otElement Then
                    ' Composite elements are handed to eaForms only when the InterceptComposites
                    ' setting is on. Otherwise False is returned and the host's own handling is
                    ' left alone.
                    If eaFormsElement.IsComposite Then
                        If My.Settings.InterceptComposites = True Then
                            ' Host dialogs are suppressed only on the paths that hand the element
                            ' to eaForms, so declined cases keep the normal host behaviour.
                            Repository.SuppressEADialogs = True
                            EFCP.lastElement = eaFormsElement
                            Return eaForms_HandleRequest(Repository, eaFormsObject) ' opens the new element form
                        Else
                            Return False
                        End If
                    Else
                        Repository.SuppressEADialogs = True 'prevents display of the element dialog if set to false
                        EFCP.lastElement = eaFormsElement
                        Return eaForms_HandleRequest(Repository, eaFormsObject) ' opens the new element form
                    End If
                ElseIf eaFormsElement.ObjectType = EA.ObjectType.otPackage Then
                    If Not eaFormsElement Is Nothing Then
                        Repository.SuppressEADialogs = True 'prevents display of the element dialog if set to false
                        Return eaForms_HandleRequest(Repository, eaFormsObject) ' opens the new element form
                    End If
                End If
            End If

        Catch ex As Exception
            xeaLogger.reportException("eaFormsAddIn - on post new element exception", ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only records the new package as EFCP.lastPackage when element interception is on. It returns
    ''' False for a missing package under interception or on an exception, and True otherwise,
    ''' including when interception is off.
    ''' </summary>
    Public Function EA_OnPostNewPackage(ByVal Repository As EA.Repository, ByVal Info As EA.EventProperties) As Boolean
        Dim ePackage As EA.Package

        Try
            Dim ID As Integer = Info.Get(0).Value
            ePackage = Repository.GetPackageByID(ID)
            If InterceptElement Then
                If ePackage Is Nothing Then
                    Return False
                Else
                    EFCP.lastPackage = ePackage
                End If
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Opens eaForms for a newly created connector when connector interception is on. Presentation
    ''' follows the TabAsDefaultPresentation setting, and the method returns the form result. It
    ''' returns False when interception is off, the connector is missing, or an exception occurs.
    ''' </summary>
    Public Function EA_OnPostNewConnector(ByVal Repository As EA.Repository, ByVal Info As EA.EventProperties) As Boolean
        Dim eaFormsConnector As EA.Connector

        Try
            Dim ID As Integer = Info.Get(0).Value
            eaFormsConnector = Repository.GetConnectorByID(ID)
            ' The question is asked only while the first-time flag is set and interception is
            ' still off. Either answer clears the flag, so it is asked at most once, and a No is
            ' saved as interception off.
            If FirstTimeConnector And Not InterceptConnector Then
                Dim question As String = cEnableText
                InterceptConnector = eafMsgBox.say(question, MsgBoxStyle.YesNo, MsgBoxStyle.Exclamation, "Enabled eaForms?") = MsgBoxResult.Yes
                FirstTimeConnector = False
            End If

            If InterceptConnector Then
                If eaFormsConnector Is Nothing Then Return False
                Dim eaFormsObject As xeaObject.xeaConnector = New xeaObject.xeaConnector(eaFormsConnector)
                Repository.SuppressEADialogs = True 'prevents display of the element dialog if set to false
                EFCP.lastConnector = eaFormsConnector
                Return eaForms_HandleRequest(Repository, eaFormsObject, My.Settings.TabAsDefaultPresentation)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' A positive DiagramID makes the opened diagram the current context and clears the last
    ''' element and package. The last connector is kept here, unlike in EA_OnTabChanged.
    ''' </summary>
    Public Sub EA_OnPostOpenDiagram(ByVal Repository As EA.Repository, ByVal DiagramID As Integer)
        Try
            If DiagramID > 0 Then
                EFCP.lastDiagram = Repository.GetDiagramByID(DiagramID)
                EFCP.lastElement = Nothing
                EFCP.lastPackage = Nothing
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError("eaFormsAddIn - On Post open diagram exception ", ex.ToString)

        End Try
    End Sub
    Public Sub EA_OnPostCloseDiagram(ByVal Repository As EA.Repository, ByVal DiagramID As Integer)
        Try
            If DiagramID > 0 Then
                ' Clears the remembered diagram only if it is the one being closed. For example,
                ' after opening diagrams 12 then 15, closing 12 leaves lastDiagram at 15.
                If Not EFCP.lastDiagram Is Nothing AndAlso EFCP.lastDiagram.DiagramID = DiagramID Then EFCP.lastDiagram = Nothing
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError(ex.ToString)
        End Try


    End Sub
    ''' <summary>
    ''' Switching to a tab with a positive DiagramID makes that diagram current and clears the
    ''' element, package and connector context. A DiagramID of 0 or less leaves everything
    ''' untouched.
    ''' </summary>
    Public Sub EA_OnTabChanged(ByVal Repository As EA.Repository, ByVal TabName As String, ByVal DiagramID As Integer)
        Try
            If DiagramID > 0 Then
                EFCP.lastDiagram = Repository.GetDiagramByID(DiagramID)
                EFCP.lastElement = Nothing
                EFCP.lastPackage = Nothing
                EFCP.lastConnector = Nothing
            End If
        Catch ex As Exception
            xeaLogger.reportApplicationError(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' These strings are both what EA_GetMenuItems returns and what EA_GetMenuState and
    ''' EA_MenuClick match on. Changing a text changes the menu and every match at once. A leading
    ''' "-" marks a submenu header and "&amp;" marks its access key.
    ''' </summary>
    Friend Const mHelp As String = "Help"
    Friend Const mAbout As String = "About eaForms"
    Friend Const _meaForms As String = "-&eaForms"
    Friend Const mSettings As String = "Settings"
    Friend Const mTracing As String = "Tracing On"
    Friend Const mEditElement As String = "Edit Element Properties"
    Friend Const mEditConnector As String = "Edit Connector Properties"
    Friend Const mOpenDesigner As String = "Open Form Designer"
    Friend Const mTabEditElement As String = "Edit element properties in tab"
    Friend Const mTabEditConnector As String = "Edit connector properties in tab"
    Friend Const _meaFormsDesign As String = "-&Advanced Mode Design Menus"
    Friend Const mSpacer As String = "_________________"
    Friend Const mLicenceAgreement As String = "View licence agreement"
    Friend Const mUserFormDefinitions As String = "List Form Definitions"
    Friend Const mExportWithMasterPassword As String = "Export using master password"
    Friend Const mExportEncryptedWithMasterPassword As String = "Export encrypted master password"
    Friend Const mFormDefinitions As String = "Manage Form Definitions"
    ''' <summary>
    ''' Differs from _meaForms only by a lowercase "f". It is the header the tree menu is built and
    ''' matched under.
    ''' </summary>
    Friend Const _mTeaForms As String = "-&eaforms"
    ''' <summary>
    ''' Same text as mEditElement, so a match on either value finds the same item.
    ''' </summary>
    Friend Const mTEditElement As String = "Edit Element Properties"
    Friend Const _mDeaForms As String = "-&eaForms"

    ''' <summary>
    ''' Works in two levels per location. An empty MenuName returns the root header string, the
    ''' header name returns the array of items, and any other name returns Nothing. Unknown
    ''' locations, including an empty one, also return Nothing.
    ''' </summary>
    Public Function EA_GetMenuItems(ByVal Repository As EA.Repository, ByVal MenuLocation As String, ByVal MenuName As String) As Object
        eaFormslibrary.EFCP.eaf_Repository = Repository
        Select Case MenuLocation
            Case "MainMenu"
                Select Case MenuName
                    Case ""
                        Return _meaForms 'return the main root menu
                    Case _meaForms ' = "-&eaForms"

                        ' Chosen from the RunTimeMode setting, not from OperatingMode. After Open
                        ' Form Designer switches OperatingMode to Design, this menu still follows
                        ' the saved setting.
                        If My.Settings.RunTimeMode Then
                            'Design related menus removed when in run time mode
                            Return {mEditElement, mEditConnector, mTabEditElement, mTabEditConnector,
                                    mUserFormDefinitions,
                                    mSettings,
                                    mTracing, mSpacer, mLicenceAgreement, mHelp, mAbout}
                        Else
                            ' The design-mode list is the run-time list plus mOpenDesigner,
                            ' inserted after mSettings.
                            Return {mEditElement, mEditConnector, mTabEditElement, mTabEditConnector,
                                    mUserFormDefinitions,
                                    mSettings, mOpenDesigner,
                                    mTracing, mSpacer, mLicenceAgreement, mHelp, mAbout}

                        End If
                    Case Else
                        Return Nothing
                End Select
            Case "TreeView"
                Select Case MenuName
                    Case ""
                        Return _mTeaForms ' level 0 menu
                    Case _mTeaForms
                        ' The tree menu offers only element editing, help and about, with no
                        ' connector, settings or designer entries.
                        Return {mTEditElement, mTabEditElement, mHelp, mAbout}
                    Case Else
                        Return Nothing
                End Select


            Case "Diagram"
                Select Case MenuName
                    Case ""
                        Return _meaForms 'return the main root menu
                    Case _meaForms
                        ' The diagram list matches the run-time main list and never includes the
                        ' designer, whatever the mode. Any other diagram menu name falls through
                        ' to the final Return Nothing.
                        Return {mEditElement, mEditConnector, mTabEditElement, mTabEditConnector,
                                mUserFormDefinitions,
                                mSettings,
                                mTracing, mSpacer, mLicenceAgreement, mHelp, mAbout}
                End Select

            Case ""
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Records the location for EA_MenuClick, then sets IsEnabled per item. Selection-dependent
    ''' items are enabled only when CheckEAFormState confirms the last selected object is the right
    ''' kind, and the tracing item's tick mirrors xeaLogger.TracingOn. Items not named leave the
    ''' flags as the host passed them, and any exception disables the item.
    ''' </summary>
    Public Sub EA_GetMenuState(ByVal Repository As EA.Repository, ByVal MenuLocation As String, ByVal MenuName As String, ByVal ItemName As String, ByRef IsEnabled As Boolean, ByRef IsChecked As Boolean)

        Try
            eaFormslibrary.EFCP.eaf_Repository = Repository
            Select Case MenuLocation
                Case "MainMenu"
                    ' The location is recorded as soon as the location matches, before the menu
                    ' name is checked, so a query for any menu under MainMenu sets it.
                    myCurrentMenuLocation = eaForms.MenuLocation.main
                    Select Case MenuName
                        Case _meaForms ' = "-&eaForms"
                            Select Case ItemName
                                Case mEditElement ' = "Edit Element Properties"
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAElClassifier, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mEditConnector
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAConnector, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mTabEditElement
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAElClassifier, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mTabEditConnector
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAConnector, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mLicenceAgreement
                                    IsEnabled = True
                                Case mHelp
                                    IsEnabled = True
                                Case mAbout
                                    IsEnabled = True
                                Case mUserFormDefinitions
                                    IsEnabled = True
                                Case mSettings
                                    IsEnabled = True
                                Case mTracing
                                    IsEnabled = True
                                    IsChecked = xeaLogger.TracingOn
                                Case mOpenDesigner
                                    IsEnabled = True
                            End Select
                    End Select
                Case "TreeView"
                    myCurrentMenuLocation = eaForms.MenuLocation.tree
                    Select Case MenuName
                        Case _mTeaForms
                            ' Tree items start enabled. The cases below then override this for the
                            ' selection-dependent items and for settings.
                            IsEnabled = True
                            Select Case ItemName
                                ' Matched by literal text, which is identical to mEditElement and
                                ' mTEditElement.
                                Case "Edit Element Properties"
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAElClassifier, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mTabEditElement
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAElClassifier, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mHelp
                                    IsEnabled = True
                                Case mAbout
                                    IsEnabled = True
                                Case mSettings
                                    IsEnabled = False
                                Case mUserFormDefinitions
                                    IsEnabled = True
                                Case mTracing
                                    IsEnabled = True
                                    IsChecked = xeaLogger.TracingOn
                            End Select
                    End Select
                Case "Diagram"
                    myCurrentMenuLocation = eaForms.MenuLocation.diagram
                    Select Case MenuName
                        Case _meaForms ' = "-&eaForms"
                            Select Case ItemName
                                Case mEditElement ' = "Edit Element Properties"
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAElClassifier, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mEditConnector
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAConnector, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mTabEditElement
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAElClassifier, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mTabEditConnector
                                    IsEnabled = CheckEAFormState(xeaObject.xeaObjectType.EAConnector, Repository, EFCP.currentlySelectedObjectGUID)
                                Case mHelp
                                    IsEnabled = True
                                Case mAbout
                                    IsEnabled = True
                                Case mSettings
                                    IsEnabled = True
                                Case mTracing
                                    IsEnabled = True
                                    IsChecked = xeaLogger.TracingOn
                                Case mUserFormDefinitions
                                    IsEnabled = True
                            End Select
                    End Select
            End Select

        Catch ex As Exception
            ' A failing check greys the item out rather than leaving the host's value in place.
            IsEnabled = False
        End Try

    End Sub
    ''' <summary>
    ''' Returns True only when the GUID is non-empty, the type stored by EA_OnContextItemChanged
    ''' matches the requested kind, and the repository finds the object. For example, with a
    ''' connector selected, the element items get False because otConnector is not otElement. A
    ''' selected package gives False for both kinds. Exceptions are logged and give False.
    ''' </summary>
    Private Function CheckEAFormState(ByVal pEAFormType As xeaObject.xeaObjectType,
                                      ByVal pRepository As EA.Repository,
                                      ByVal pGUID As String) As Boolean
        Try

            If Not pGUID = "" Then
                Select Case pEAFormType
                    Case xeaObjectType.EAConnector
                        If EFCP.currentlySelectedObjectType = EA.ObjectType.otConnector Then
                            Dim eaFormsConnector As EA.Connector = pRepository.GetConnectorByGuid(pGUID)
                            If Not eaFormsConnector Is Nothing Then
                                Return True
                            End If
                        End If
                    Case xeaObjectType.EAElClassifier
                        If EFCP.currentlySelectedObjectType = EA.ObjectType.otElement Then
                            Dim eaFormsElement As EA.Element = pRepository.GetElementByGuid(pGUID)
                            If Not eaFormsElement Is Nothing Then Return True
                        End If
                End Select
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString())
        End Try

        Return False
    End Function
    ''' <summary>
    ''' Dispatches on the clicked item's text and on the location recorded by the last
    ''' EA_GetMenuState call. Tree clicks use their own branch and all other locations share one.
    ''' With no repository, the error is reported and nothing runs.
    ''' </summary>
    Public Sub EA_MenuClick(ByVal Repository As EA.Repository, ByVal MenuName As String, ByVal ItemName As String)
        If Repository Is Nothing Then
            xeaLogger.reportApplicationError("EAFormsAddInMenu - Menu click no repository set")
            Exit Sub
        End If

        Try
            EFCP.eaf_Repository = Repository
            Select Case myCurrentMenuLocation
                Case eaForms.MenuLocation.tree
                    Select Case ItemName
                        Case mUserFormDefinitions
                            ' The list of form definitions is shown modally and disposed once
                            ' closed.
                            Dim listofFDsForm As frmListOfRunTimeFDs = New frmListOfRunTimeFDs()
                            listofFDsForm.ShowDialog()
                            listofFDsForm.Dispose()

                        Case "Edit Element Properties"
                            EditItem(Repository, False)
                        Case mTabEditElement
                            EditItem(Repository, True)
                        Case mHelp
                            support.HelpHelper.helpFor(Nothing, "eaFormsHelp.chm", 1000)
                        Case mAbout
                            doAbout()
                        ' After the dialog closes, OperatingMode is refreshed from the setting,
                        ' picking up any mode change the dialog saved.
                        Case mSettings
                            Dim settingsform As frmSettings = New frmSettings(OperatingMode)
                            settingsform.TopMost = True
                            settingsform.ShowDialog()
                            settingsform.Dispose()
                            If My.Settings.RunTimeMode Then
                                OperatingMode = eaFormsOperatingModes.Modes.RunTime
                            Else
                                OperatingMode = eaFormsOperatingModes.Modes.Design
                            End If
                        Case mTracing
                            ' Flips tracing and shows or hides the trace window to match, so the
                            ' window's visibility follows the new state.
                            xeaLogger.TracingOn = Not xeaLogger.TracingOn
                            xeaLogger.ShowTraceWindow(xeaLogger.TracingOn)
                    End Select
                Case Else
                    Select Case ItemName
                        Case "Edit Element Properties"
                            EditItem(Repository, False)
                        ' Both connector items call the same EditItem as the element items.
                        ' EditItem picks the form from the host's current context type, not from
                        ' the item clicked, so pAsTab is the only thing these cases change.
                        Case mEditConnector
                            EditItem(Repository, False)
                        Case mTabEditElement
                            EditItem(Repository, True) 'open the tab
                        Case mTabEditConnector
                            EditItem(Repository, True) 'open the tab
                        Case mSettings
                            eaFormslibrary.EFCP.eaf_Repository = Repository
                            ' Here the mode is refreshed before the dialog opens, so the dialog
                            ' receives the current saved mode. It is not refreshed again
                            ' afterwards.
                            If My.Settings.RunTimeMode Then
                                OperatingMode = eaFormsOperatingModes.Modes.RunTime
                            Else
                                OperatingMode = eaFormsOperatingModes.Modes.Design
                            End If
                            Dim settingsform As frmSettings = New frmSettings(OperatingMode)
                            settingsform.TopMost = True
                            settingsform.ShowDialog()
                            settingsform.Dispose()

                        Case mUserFormDefinitions
                            Dim listofFDsForm As frmListOfRunTimeFDs = New frmListOfRunTimeFDs()
                            listofFDsForm.ShowDialog()
                            listofFDsForm.Dispose()
                        Case mOpenDesigner


                            Try
                                OpenFormDesigner()
                                ' The mode becomes Design only if OpenFormDesigner returns without
                                ' throwing. A failure is logged and the mode is left as it was.
                                OperatingMode = eaFormsOperatingModes.Modes.Design
                            Catch ex As Exception
                                xeaLogger.reportException("eaFormsAddIn - Form Definitions menu exception", ex.ToString())
                            End Try

                        Case mLicenceAgreement
                            Try
                                Dim licenceText As frmLicenceAgreement = New frmLicenceAgreement()
                                licenceText.ShowDialog()
                                licenceText.Dispose()
                            Catch ex As Exception
                                xeaLogger.reportException("eaFormsAddIn licence agreement Exception", ex.ToString)
                            End Try

                        Case mHelp
                            support.HelpHelper.helpFor(Nothing, "eaFormsHelp.chm", 1000)
                        Case mAbout
                            doAbout()
                        Case mTracing
                            xeaLogger.TracingOn = Not xeaLogger.TracingOn
                            xeaLogger.ShowTraceWindow(xeaLogger.TracingOn)
                    End Select
            End Select
        Catch ex As Exception
            xeaLogger.reportException("eaFormsAddIn Menu click exception : ", ex.ToString())

        End Try

    End Sub
    ''' <summary>
    ''' Reads the selection from the repository's context object and type, not from the values EFCP
    ''' stored. It wraps the object for eaForms and returns the form request's result. A package is
    ''' looked up as the element with the same GUID. Unsupported types show a message and return
    ''' False, and failed casts or other exceptions are logged and return False.
    ''' </summary>
    Private Function EditItem(ByVal pRepository As EA.Repository, ByVal pAsTab As Boolean) As Boolean

        Try
            If Not pRepository Is Nothing Then
                Dim pofObject As Object
                pofObject = pRepository.GetContextObject
                Dim pAppliedObjectType As EA.ObjectType = pRepository.GetContextItemType
                Try
                    Select Case pAppliedObjectType
                        Case EA.ObjectType.otElement
                            Dim eaElementObject As EA.Element = CType(pofObject, EA.Element)
                            Dim foEAFormsObject As xeaObject.xeaElement = New xeaObject.xeaElement(eaElementObject)
                            Return eaForms_HandleRequest(pRepository, foEAFormsObject, pAsTab)
                        Case EA.ObjectType.otPackage 'this is used to call the intercept on a package
                            Dim ePackage As EA.Package = CType(pofObject, EA.Package)
                            ' The package's own GUID is used to fetch its element, and that
                            ' element is handed to the same form request as an ordinary element.
                            Dim pElement As EA.Element = pRepository.GetElementByGuid(ePackage.PackageGUID)
                            Dim foEAFormsObject As xeaElement = New xeaElement(pElement)
                            Return eaForms_HandleRequest(pRepository, foEAFormsObject, pAsTab)

                        Case EA.ObjectType.otConnector
                            Dim eaConnector As EA.Connector = CType(pofObject, EA.Connector)
                            Dim foConnectorObject As xeaObject.xeaConnector = New xeaConnector(eaConnector)
                            Return eaForms_HandleRequest(pRepository, foConnectorObject, pAsTab)

                        Case Else
                            eafMsgBox.say("eaForms error - The selected item is not an valid eaForms item", _
                                          MsgBoxStyle.OkOnly, _
                                          MsgBoxStyle.Information, _
                                          "Selected item is not a valid eaForms Item")
                            Return False

                    End Select
                Catch ex As InvalidCastException
                    ' Cast failures are logged separately from other errors, and both fall through
                    ' to the final Return False.
                    xeaLogger.reportException("Invalid Cast exception " + ex.ToString(), "")
                Catch ex As Exception
                    xeaLogger.reportException("eaFormsAddIn Edit Element Exception ", ex.ToString)

                End Try
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Shows the about box modally and disposes it when closed. Errors are only logged.
    ''' </summary>
    Private Sub doAbout()
        Try
            Dim aboutBox As frmAboutBox = New frmAboutBox
            aboutBox.ShowDialog()
            aboutBox.Dispose()


        Catch ex As Exception
            xeaLogger.reportException("eaFormsAddIn About exception ", ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Each read goes straight to the setting and each write saves at once, so an answer to the
    ''' first-time question survives restarts. The four Intercept properties below all follow this
    ''' pattern for their own kind.
    ''' </summary>
    Friend Shared Property InterceptElement As Boolean
        Set(value As Boolean)
            My.Settings.InterceptElements = value
            My.Settings.Save()
        End Set
        Get
            Return My.Settings.InterceptElements
        End Get
    End Property


    Friend Shared Property InterceptConnector As Boolean
        Get
            Return My.Settings.InterceptConnectors
        End Get
        Set(value As Boolean)
            My.Settings.InterceptConnectors = value
            My.Settings.Save()
        End Set
    End Property
    Friend Shared Property InterceptAttribute As Boolean
        Get
            Return My.Settings.InterceptAttributes
        End Get
        Set(value As Boolean)
            My.Settings.InterceptAttributes = value
            My.Settings.Save()
        End Set
    End Property
    Friend Shared Property InterceptMethod As Boolean
        Get
            Return My.Settings.InterceptMethods
        End Get
        Set(value As Boolean)
            My.Settings.InterceptMethods = value
            My.Settings.Save()
        End Set
    End Property


    ''' <summary>
    ''' True until the first-time question for elements and packages has been answered. The
    ''' double-click handler clears it after asking, and the three sibling flags do the same for
    ''' their own kinds.
    ''' </summary>
    Private Shared Property FirstTimeElement As Boolean
        Get
            Return My.Settings.FirstTimeElement
        End Get
        Set(value As Boolean)
            My.Settings.FirstTimeElement = value
            My.Settings.Save()
        End Set
    End Property

    Private Shared Property FirstTimeConnector As Boolean
        Get
            Return My.Settings.FirstTimeConnector
        End Get
        Set(value As Boolean)
            My.Settings.FirstTimeConnector = value
            My.Settings.Save()
        End Set
    End Property
    Private Shared Property FirstTimeAttribute As Boolean
        Get
            Return My.Settings.FirstTimeAttribute
        End Get
        Set(value As Boolean)
            My.Settings.FirstTimeAttribute = value
            My.Settings.Save()
        End Set
    End Property
    Private Shared Property FirstTimeMethod As Boolean
        Get
            Return My.Settings.FirstTimeMethod
        End Get
        Set(value As Boolean)
            My.Settings.FirstTimeMethod = value
            My.Settings.Save()
        End Set
    End Property

    Private FirstTime As Boolean = True
    ''' <summary>
    ''' The question text shared by the first-time prompts. Each call site supplies its own title.
    ''' </summary>
    Private Const cEnableText As String = "Enable eaForms?"

    ''' <summary>
    ''' For each object kind, the method first asks the one-time question if needed and then acts
    ''' only when that kind is intercepted. Elements, packages and connectors go to
    ''' eaForms_HandleRequest, with presentation from TabAsDefaultPresentation. Attributes and
    ''' methods open their own dialogs. It returns the form's result, or False when nothing was
    ''' handled or an exception occurred.
    ''' </summary>
    Public Function EA_OnContextItemDoubleClicked(ByVal Repository As EA.Repository, ByVal GUID As String, ByVal ot As EA.ObjectType) As Boolean
        eaFormslibrary.EFCP.eaf_Repository = Repository
        Try
            Dim eaFormsElement As EA.Element = Nothing
            Dim eaFormsConnector As EA.Connector = Nothing
            Dim eaFormsAttribute As EA.Attribute = Nothing
            Dim eaFormsMethod As EA.Method = Nothing
            Select Case ot
                Case EA.ObjectType.otElement ' Element double click - EA is looking for the form to open.
                    eaFormsElement = Repository.GetElementByGuid(GUID)
                    If eaFormsElement Is Nothing Then
                        xeaLogger.reportApplicationError("No element in EA_OnContextItemDoubleClicked")
                        Return False
                    End If

                    If FirstTimeElement And Not InterceptElement Then
                        ' The answer is saved through the property and the flag cleared, so the
                        ' question is asked once. Elements and packages share this single flag and
                        ' setting.
                        InterceptElement = eafMsgBox.say(cEnableText, MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Intercept packages/elements") = MsgBoxResult.Yes
                        FirstTimeElement = False
                    End If

                    If InterceptElement Then
                        'use the treeview to locate a folder or package and it gets here with a type of package and GUID of package - the next line is the try to eliminate it
                        If ot = EA.ObjectType.otElement Then
                            If Not eaFormsElement Is Nothing Then
                                If eaFormsElement.IsComposite Then
                                    ' As with new elements, composites are opened only when
                                    ' InterceptComposites is on, and otherwise False is returned.
                                    If My.Settings.InterceptComposites Then
                                        Return eaForms_HandleRequest(Repository, New xeaObject.xeaElement(eaFormsElement), My.Settings.TabAsDefaultPresentation) ' opens the element form
                                    Else
                                        Return False
                                    End If
                                Else
                                    Return eaForms_HandleRequest(Repository, New xeaObject.xeaElement(eaFormsElement), My.Settings.TabAsDefaultPresentation) ' opens the element form
                                End If
                            End If
                        End If
                    End If
                Case EA.ObjectType.otPackage
                    If FirstTimeElement And Not InterceptElement Then
                        InterceptElement = eafMsgBox.say(cEnableText, MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Intercept packages/elements") = MsgBoxResult.Yes
                        FirstTimeElement = False
                    End If
                    If InterceptElement Then
                        ' A package's GUID is looked up as an element. If no element has that
                        ' GUID, False is returned.
                        eaFormsElement = Repository.GetElementByGuid(GUID)
                        If Not eaFormsElement Is Nothing Then
                            Return eaForms_HandleRequest(Repository, New xeaObject.xeaElement(eaFormsElement), My.Settings.TabAsDefaultPresentation) ' opens the element form
                        Else
                            Return False
                        End If
                    End If

                Case EA.ObjectType.otConnector
                    If FirstTimeConnector AndAlso Not InterceptConnector Then
                        InterceptConnector = eafMsgBox.say(cEnableText, MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Intercept Connectors") = MsgBoxResult.Yes
                        FirstTimeConnector = False
                    End If
                    If InterceptConnector Then
                        eaFormsConnector = Repository.GetConnectorByGuid(GUID)
                        If Not eaFormsConnector Is Nothing Then
                            Return eaForms_HandleRequest(Repository, New xeaObject.xeaConnector(eaFormsConnector), My.Settings.TabAsDefaultPresentation) ' opens the element form
                        Else
                            Return False
                        End If
                    End If
                Case EA.ObjectType.otAttribute
                    If FirstTimeAttribute AndAlso Not InterceptAttribute Then
                        InterceptAttribute = eafMsgBox.say(cEnableText, MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Enable attribute intercept") = MsgBoxResult.Yes
                        FirstTimeAttribute = False
                    End If
                    If InterceptAttribute Then
                        eaFormsAttribute = Repository.GetAttributeByGuid(GUID)
                        If Not eaFormsAttribute Is Nothing Then 'create dialog here

                            ' The parent element is found through ParentID and stored as
                            ' EFCP.lastElement before the dialog opens, and its name goes into the
                            ' title. If the parent cannot be resolved, the resulting exception is
                            ' caught below and False is returned.
                            Dim eaFormsElementforAttribute As EA.Element = Repository.GetElementByID(eaFormsAttribute.ParentID)
                            eaFormslibrary.EFCP.lastElement = eaFormsElementforAttribute
                            Dim attributeForm = New eaFormsGenerator.FGGadgets.frmAttribute(eaFormsAttribute, Repository, eaFormsElementforAttribute, "Attribute for element: " + eaFormsElementforAttribute.Name)
                            attributeForm.ShowDialog()
                            ' The exit status is copied out before Dispose, because the form
                            ' cannot be used once disposed.
                            Dim attributeExitStatus As Boolean = attributeForm.exitStatus
                            attributeForm.Dispose()
                            Return attributeExitStatus
                        Else
                            Return False
                        End If
                    End If
                Case EA.ObjectType.otMethod
                    If FirstTimeMethod AndAlso Not InterceptMethod Then
                        InterceptMethod = eafMsgBox.say(cEnableText, MsgBoxStyle.YesNo, MsgBoxStyle.Question, "Enable method intercept") = MsgBoxResult.Yes
                        FirstTimeMethod = False
                    End If
                    If InterceptMethod Then
                        eaFormsMethod = Repository.GetMethodByGuid(GUID)
                        If Not eaFormsMethod Is Nothing Then 'create dialog here

                            ' As for attributes, the parent element becomes EFCP.lastElement and
                            ' supplies the dialog title.
                            Dim eaFormsElementforMethod As EA.Element = Repository.GetElementByID(eaFormsMethod.ParentID)
                            eaFormslibrary.EFCP.lastElement = eaFormsElementforMethod
                            Dim methodform = New eaFormsGenerator.FGGadgets.frmMethod(eaFormsMethod, Repository, eaFormsElementforMethod, "Method for element: " + eaFormsElementforMethod.Name)
                            methodform.ShowDialog()
                            Dim methodExitStatus As Boolean = methodform.exitStatus
                            methodform.Dispose()
                            Return methodExitStatus
                        Else
                            Return False
                        End If
                    End If

            End Select

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Uses one of two sources. A configuration file named in user settings is applied only if its
    ''' newconfigDate is later than the saved LastConfigurationFileDate, so an equal date skips it
    ''' and returns False. Otherwise a file in the installed directory is applied on every call,
    ''' whenever it exists and loads. Returns True only when updates were applied, and exceptions
    ''' are logged.
    ''' </summary>
    Function processConfigurationFile(ByVal pRepository As EA.Repository) As Boolean
        Dim configurationUsed As Boolean = False
        Try
            Dim currentConfigurationFile As ConfigurationFile = Nothing
            If My.Settings.ConfigurationFile <> "" Then 'check to see whether the configuration file setting is used
                xeaLogger.write("Using configuration file as specified in user settings" + My.Settings.ConfigurationFile)
                currentConfigurationFile = New ConfigurationFile(pRepository)
                If currentConfigurationFile.loadConfigurationFile(My.Settings.ConfigurationFile) Then
                    If currentConfigurationFile.newconfigDate > My.Settings.LastConfigurationFileDate Then
                        ' The settings-file path updates definitions with UpdateFD, while the
                        ' installed-file path below uses UpdateLocalFD.
                        currentConfigurationFile.UpdateFD()
                        currentConfigurationFile.UpdateMDGs()
                        currentConfigurationFile.UpdateUserSettings()
                        ' Saving the file's date means the same settings file is not applied again
                        ' on the next connect.
                        My.Settings.LastConfigurationFileDate = currentConfigurationFile.newconfigDate
                        My.Settings.Save()
                        configurationUsed = True
                    End If

                Else
                    xeaLogger.write("Failed to load configuration file: " + My.Settings.ConfigurationFile + " from server")
                End If
            Else
                Dim response As String = support.FileFunctions.geteaFormsInstalledPath 'is this a valid directory
                If response <> "" Then
                    ' A trailing backslash is removed so the join adds exactly one separator. For
                    ' example, "dir\" becomes "dir" and then "dir\eaFormsConfig.txt".
                    If response(response.Length - 1) = "\" Then ' remove a trailing "\"
                        response = Left(response, response.Length - 1)
                    End If
                    Dim configFileName As String = response + "\" + configFile
                    If support.FileFunctions.checkFileExist(configFileName) Then
                        xeaLogger.write("Using configuration file from installation directory: " + configFileName)
                        currentConfigurationFile = New ConfigurationFile(pRepository)
                        If currentConfigurationFile.loadConfigurationFile(configFileName) Then
                            currentConfigurationFile.UpdateLocalFD()
                            currentConfigurationFile.UpdateMDGs()
                            currentConfigurationFile.UpdateUserSettings()
                            ' The date is saved here too, but this branch never compares it, so
                            ' the installed file is reapplied on each connect.
                            My.Settings.LastConfigurationFileDate = currentConfigurationFile.newconfigDate
                            My.Settings.Save()
                            configurationUsed = True
                        End If
                    End If
                End If
            End If
            ' The configuration object is disposed whichever branch created it, including after a
            ' failed load.
            If Not currentConfigurationFile Is Nothing Then
                currentConfigurationFile.Dispose()
            End If

        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try

        Return configurationUsed
    End Function
    ''' <summary>
    ''' The name of the configuration file looked for in the installed directory when no
    ''' configuration file is set in user settings.
    ''' </summary>
    Private configFile As String = "eaFormsConfig.txt"

    ''' <summary>
    ''' Holds the controller from the most recent form request. Each request replaces it.
    ''' </summary>
    Private _FG_Controller As FG_Controller
    ''' <summary>
    ''' Handles the request for a form.
    ''' </summary>
    ''' <param name="pRepository">A reference to an EA.repository</param>
    ''' <param name="pEAItem">An item represented as an xeaObject</param>
    ''' <returns>Boolean, True if the accept button is clicked on the form otherwise false</returns>
    ''' <remarks>This is the controller class for the whole module.  It validates whethe an item request can be met
    ''' opens the form and passes the item back to be updated.</remarks>
    Private Function eaForms_HandleRequest(ByVal pRepository As EA.Repository, ByVal pEAItem As VelriNex.xeaObject.I_xeaObject,
                                           Optional ByVal pAsTab As Boolean = False) As Boolean

        Try
            ' A new controller is created for every request, so no controller state is carried
            ' from one form request to the next.
            _FG_Controller = New FG_Controller()

            If Not _FG_Controller Is Nothing Then

                ' The caller receives the controller's result directly, with Nothing passed as its
                ' third argument. Any exception is logged and gives False.
                Return _FG_Controller.HandleRequest(pEAItem, pAsTab, Nothing)
            End If
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString)
        End Try
        Return False
    End Function


End Class
