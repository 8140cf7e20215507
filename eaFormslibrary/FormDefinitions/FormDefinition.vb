Imports System.ComponentModel
Imports System.Xml.Serialization
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.FormStore
Imports VelriNex.xeaObject

Namespace FormDefinitions

    ''' <summary>
    ''' A form definition (FD): the form the designer draws and the generator builds for an EA
    ''' element or connector of a given type and stereotype, with its controls in tab order.
    ''' </summary>
    Public Class FormDefinition

        Public Property Name As String = ""
        Public Property Notes As String = ""
        Public Property width As Integer = 400
        Public Property Height As Integer = 300
        <XmlIgnore()> Public Property BackColor As Color = EFCP.FormBackColor
        <XmlIgnore()> Public Property ForeColor As Color = EFCP.FormForeColor
        <XmlIgnore()> Public Property Font As Font = EFCP.Font
        ''' <summary>Background image; its Tag holds the file it came from.</summary>
        <XmlIgnore()> Public Property BackImage As Image = Nothing
        Public Property Tooltip As String = ""
        ''' <summary>Script run before the form is built; optional "JScript"/"VBScript" prefix, entry point main.</summary>
        Public Property PreLoadScript As String = ""
        Public Property IncludeDefaultScript As Boolean = False
        Public Property AncestorStereoType As String = ""
        ''' <summary>When True an element's metatype counts as a stereotype match.</summary>
        Public Property useMetaTypes As Boolean = False
        ''' <summary>The EA type the form is for, e.g. Class, Requirement, Association.</summary>
        Public Property FormEAItemType As String = ""
        ''' <summary>Element form or connector form.</summary>
        <XmlIgnore()> Public Property EAFormType As xeaObjectType = xeaObjectType.Element
        ''' <summary>MDG technology; "" and "EA Core Elements" both mean a core form.</summary>
        Public Property MDG As String = ""
        Public Property MDGStereotype As String = ""
        ''' <summary>Stereotypes the form applies to; empty means all.</summary>
        <XmlArrayItem(GetType(String))>
        Public Property Stereotypes As New ArrayList
        Public Property isActive As Boolean = False
        Public Property Modified As String = Nothing
        <XmlArrayItem("Control")>
        Public Property Controls As New List(Of I_ControlProperties)

        ''' <summary>False when the definition changed since the store was last loaded or saved.</summary>
        Public ReadOnly Property Saved As Boolean
            Get
                Return _SavedText IsNot Nothing AndAlso _SavedText = FS_Format.toText(Me)
            End Get
        End Property
        Private _SavedText As String = Nothing

        ''' <summary>Marks the definition as it is now as saved (pSaved) or as not saved.</summary>
        Friend Sub setSaved(pSaved As Boolean)
            _SavedText = If(pSaved, FS_Format.toText(Me), Nothing)
        End Sub

        ''' <summary>ID within its store for this session, given by the store.</summary>
        <XmlIgnore()> Public Property sessionID As Integer = 0

        Public Sub New()
        End Sub

        ''' <summary>A copy of pFD, with copies of its controls.</summary>
        Public Sub New(pFD As FormDefinition)
            Dim myCopy As FormDefinition = FS_Format.copy(pFD)
            For Each p As Reflection.PropertyInfo In GetType(FormDefinition).GetProperties()
                If p.CanWrite Then p.SetValue(Me, p.GetValue(myCopy))
            Next
            If BackImage IsNot Nothing Then BackImage.Tag = pFD.BackImage.Tag
            sessionID = 0
        End Sub

        ' The file keeps the form type by number, and colours, fonts and images as text (see FS_Format).
        <Browsable(False), XmlElement("EAFormType")>
        Public Property EAFormTypeNumber As Integer
            Get
                Return EAFormType
            End Get
            Set(value As Integer)
                EAFormType = CType(value, xeaObjectType)
            End Set
        End Property

        <Browsable(False), XmlElement("BackColor")>
        Public Property BackColorText As String
            Get
                Return FS_Format.fromColor(BackColor)
            End Get
            Set(value As String)
                BackColor = FS_Format.toColor(value)
            End Set
        End Property

        <Browsable(False), XmlElement("ForeColor")>
        Public Property ForeColorText As String
            Get
                Return FS_Format.fromColor(ForeColor)
            End Get
            Set(value As String)
                ForeColor = FS_Format.toColor(value)
            End Set
        End Property

        <Browsable(False), XmlElement("Font")>
        Public Property FontText As String
            Get
                Return FS_Format.fromFont(Font)
            End Get
            Set(value As String)
                Font = FS_Format.toFont(value)
            End Set
        End Property

        <Browsable(False), XmlElement("BackImage")>
        Public Property BackImageText As String
            Get
                Return FS_Format.fromImage(BackImage)
            End Get
            Set(value As String)
                BackImage = FS_Format.toImage(value)
            End Set
        End Property

        ''' <summary>Adds a control definition at the end of the form's controls.</summary>
        Public Sub AddControlToFD(pCD As I_ControlProperties)
            For Each c As I_ControlProperties In Controls
                If c.name = pCD.name Then
                    pCD.name = pCD.name & pCD.ControlID
                    Exit For
                End If
            Next
            Controls.Add(pCD)
        End Sub

        ''' <summary>
        ''' This definition made into a new element form: the default size, colours and font, and
        ''' a Save and a Cancel button but no fields.
        ''' </summary>
        Public Function createBasicElementForm() As FormDefinition
            Return createBasicForm(xeaObjectType.Element)
        End Function

        ''' <summary>This definition made into a new connector form, as createBasicElementForm.</summary>
        Public Function createBasicConnectorForm() As FormDefinition
            Return createBasicForm(xeaObjectType.Connector)
        End Function

        Friend Function createBasicForm(pType As xeaObjectType) As FormDefinition
            EAFormType = pType
            If width < 100 Then width = 400
            If Height < 100 Then Height = 300
            BackColor = EFCP.FormBackColor
            ForeColor = EFCP.FormForeColor
            Font = EFCP.Font
            isActive = False
            Controls.Clear()
            addBasicButton("Save", width - 190)
            addBasicButton("Cancel", width - 95)
            Return Me
        End Function

        Private Sub addBasicButton(pAction As String, pX As Integer)
            Dim myButton As New ButtonProperties
            myButton.Action = pAction
            myButton.DisplayText = pAction
            myButton.name = "bt" & pAction
            myButton.x = pX
            myButton.y = Height - 35
            myButton.width = 85
            myButton.anchor = "Bottom, Right"
            myButton.BackColor = SystemColors.Control
            myButton.ForeColor = EFCP.ControlForeColor
            myButton.ControlID = Controls.Count + 1
            myButton.taborder = Controls.Count + 1
            Controls.Add(myButton)
        End Sub

    End Class

End Namespace
