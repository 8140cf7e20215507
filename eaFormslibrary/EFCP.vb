Imports System.IO
Imports eaFormslibrary.FormDefinitions
Imports eaFormslibrary.FormStore

''' <summary>
''' The operating modes of eaForms. DesignTime is another name for Design.
''' </summary>
Public Class eaFormsOperatingModes
    Public Enum Modes
        RunTime = 0
        Design = 1
        DesignTime = 1
        Designer = 2
        CE = 3
    End Enum
End Class

''' <summary>
''' eaForms common properties: the state shared by the add-in, the designer and the generator.
''' A module, so that its members can also be written as eaFormslibrary.eaf_FD and so on.
''' </summary>
Public Module EFCP

    ''' <summary>The repository of the current model, set by every entry point from EA.</summary>
    Public eaf_Repository As EA.Repository
    ''' <summary>The current form definition: the one being edited or generated.</summary>
    Public eaf_FD As FormDefinition
    ''' <summary>The run time form store.</summary>
    Public RTFS As FS_FormStore
    ''' <summary>The designer's form store; Nothing until the form manager opens.</summary>
    Public FBFS As FS_FormStore
    ''' <summary>Number of generated forms and tabs opened in this session.</summary>
    Public FG_FormDepth As UInteger = 0

    Public currentlySelectedObjectGUID As String = ""
    Public currentlySelectedObjectType As EA.ObjectType
    Public lastPackage As EA.Package
    Public lastElement As EA.Element
    Public lastDiagram As EA.Diagram
    Public lastConnector As EA.Connector
    Public lastAttribute As EA.Attribute
    Public lastMethod As EA.Method

    ''' <summary>Last font picked in the designer and the font of new controls.</summary>
    Public Property Font As Font = New Font("Microsoft Sans Serif", 8.25)

    Friend _AccessRTFilename As String = Nothing
    Friend _AccessDesignerFilename As String = ""

    ''' <summary>Folder of the eaForms user files, where downloaded and default definitions files go.</summary>
    Friend ReadOnly Property eaFormsDataFolder As String
        Get
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "DorviBex", "eaForms")
        End Get
    End Property

    ''' <summary>
    ''' The run time file actually loaded or saved last; "" when the last load or save failed.
    ''' Before any access it is the default run time file.
    ''' </summary>
    Public ReadOnly Property AccessRTFilename As String
        Get
            If _AccessRTFilename Is Nothing Then Return Path.Combine(eaFormsDataFolder, "eaFormsRunTime.xml")
            Return _AccessRTFilename
        End Get
    End Property

    ''' <summary>The designer file actually loaded or saved last; "" when it failed.</summary>
    Public ReadOnly Property AccessDesignerFilename As String
        Get
            Return _AccessDesignerFilename
        End Get
    End Property

    ''' <summary>Path of the run time definitions file; kept in the library's settings.</summary>
    Public Property RTFSFilename As String
        Get
            Return My.Settings.RTFSFilename
        End Get
        Set(value As String)
            My.Settings.RTFSFilename = If(value, "")
            SaveSettings()
        End Set
    End Property

    ''' <summary>Path of the designer definitions file; kept in the library's settings.</summary>
    Public Property DesignerFSFilename As String
        Get
            Return My.Settings.DesignerFSFilename
        End Get
        Set(value As String)
            My.Settings.DesignerFSFilename = If(value, "")
            SaveSettings()
        End Set
    End Property

    Public Property FormBackColor As Color
        Get
            Return My.Settings.FormBackColor
        End Get
        Set(value As Color)
            My.Settings.FormBackColor = value
            SaveSettings()
        End Set
    End Property

    Public Property FormForeColor As Color
        Get
            Return My.Settings.FormForeColor
        End Get
        Set(value As Color)
            My.Settings.FormForeColor = value
            SaveSettings()
        End Set
    End Property

    Public Property ControlBackColor As Color
        Get
            Return My.Settings.ControlBackColor
        End Get
        Set(value As Color)
            My.Settings.ControlBackColor = value
            SaveSettings()
        End Set
    End Property

    Public Property ControlForeColor As Color
        Get
            Return My.Settings.ControlForeColor
        End Get
        Set(value As Color)
            My.Settings.ControlForeColor = value
            SaveSettings()
        End Set
    End Property

    Private Sub SaveSettings()
        Try
            My.Settings.Save()
        Catch ex As Exception
            PririLia.xeaLogger.reportException("eaFormslibrary settings save exception", ex.ToString)
        End Try
    End Sub

End Module
