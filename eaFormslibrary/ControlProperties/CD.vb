Imports System.ComponentModel
Imports System.Xml.Serialization
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.FormStore

''' <summary>
''' The base of every control definition (CD): what a control on a form definition is, where it
''' sits and how it looks. The designer edits these properties in a property grid, the generator
''' builds the form's controls from them. A change to a visual property raises
''' CD.RefreshControlFromCD so the designer redraws the control.
''' </summary>
<XmlInclude(GetType(ButtonProperties)), XmlInclude(GetType(CheckBoxProperties)), XmlInclude(GetType(ComboBoxProperties)),
 XmlInclude(GetType(DataGridViewProperties)), XmlInclude(GetType(LabelProperties)), XmlInclude(GetType(LinkLabelProperties)),
 XmlInclude(GetType(ListViewProperties)), XmlInclude(GetType(RelatedElementProperties)), XmlInclude(GetType(RichTextBoxProperties)),
 XmlInclude(GetType(TextBoxProperties))>
Public MustInherit Class I_ControlProperties

    Private _name As String = ""
    Private _x As Integer
    Private _y As Integer
    Private _width As Integer = 100
    Private _height As Integer = 20
    Private _BackColor As Color = Color.Wheat
    Private _ForeColor As Color = Color.Black
    Private _Font As Font = EFCP.Font
    Private _anchor As String = "Top, Left"
    Private _autosize As Boolean = False
    Private _enabled As Boolean = True

    ''' <summary>The kind of control, set by the constructor of each definition class.</summary>
    <Category("Control"), Description("The kind of control")>
    Public ReadOnly Property controltype As ControlProperties.ControlProperties.ControlTypes

    Protected Sub New(pType As ControlProperties.ControlProperties.ControlTypes, pName As String, pWidth As Integer, pHeight As Integer)
        controltype = pType
        _name = pName
        _width = pWidth
        _height = pHeight
    End Sub

    ''' <summary>Raises the designer's redraw for this control.</summary>
    Protected Sub Changed()
        CD.RaiseRefresh(ControlID)
    End Sub

    ''' <summary>The ID of the control within its form definition.</summary>
    <Browsable(False)>
    Public Property ControlID As Integer

    ''' <summary>The session ID of the owning form definition.</summary>
    <Browsable(False)>
    Public Property FormID As Integer

    <Category("Control"), Description("Name of the control")>
    Public Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            Changed()
        End Set
    End Property

    <Category("Layout"), Description("Distance from the left of the form")>
    Public Property x As Integer
        Get
            Return _x
        End Get
        Set(value As Integer)
            _x = value
            Changed()
        End Set
    End Property

    <Category("Layout"), Description("Distance from the top of the form")>
    Public Property y As Integer
        Get
            Return _y
        End Get
        Set(value As Integer)
            _y = value
            Changed()
        End Set
    End Property

    <Category("Layout")>
    Public Property width As Integer
        Get
            Return _width
        End Get
        Set(value As Integer)
            _width = value
            Changed()
        End Set
    End Property

    <Category("Layout")>
    Public Property height As Integer
        Get
            Return _height
        End Get
        Set(value As Integer)
            _height = value
            Changed()
        End Set
    End Property

    <Category("Appearance"), XmlIgnore()>
    Public Property BackColor As Color
        Get
            Return _BackColor
        End Get
        Set(value As Color)
            _BackColor = value
            Changed()
        End Set
    End Property

    <Category("Appearance"), XmlIgnore()>
    Public Property ForeColor As Color
        Get
            Return _ForeColor
        End Get
        Set(value As Color)
            _ForeColor = value
            Changed()
        End Set
    End Property

    <Category("Appearance"), XmlIgnore()>
    Public Property Font As Font
        Get
            Return _Font
        End Get
        Set(value As Font)
            _Font = value
            Changed()
        End Set
    End Property

    <Category("Layout"), Description("Edges the control is anchored to, e.g. ""Top, Left, Right""")>
    Public Property anchor As String
        Get
            Return _anchor
        End Get
        Set(value As String)
            _anchor = value
            Changed()
        End Set
    End Property

    <Category("Layout")>
    Public Property autosize As Boolean
        Get
            Return _autosize
        End Get
        Set(value As Boolean)
            _autosize = value
            Changed()
        End Set
    End Property

    <Category("Behavior")>
    Public Property enabled As Boolean
        Get
            Return _enabled
        End Get
        Set(value As Boolean)
            _enabled = value
            Changed()
        End Set
    End Property

    <Category("Behavior")>
    Public Property taborder As Integer

    <Category("Behavior"), Description("Tool tip; also the field's label in the list of fields to complete")>
    Public Property tooltip As String = ""

    ' The file keeps colours, fonts and images as text (see FS_Format).
    <Browsable(False), XmlElement("BackColor")>
    Public Property BackColorText As String
        Get
            Return FS_Format.fromColor(_BackColor)
        End Get
        Set(value As String)
            _BackColor = FS_Format.toColor(value)
        End Set
    End Property

    <Browsable(False), XmlElement("ForeColor")>
    Public Property ForeColorText As String
        Get
            Return FS_Format.fromColor(_ForeColor)
        End Get
        Set(value As String)
            _ForeColor = FS_Format.toColor(value)
        End Set
    End Property

    <Browsable(False), XmlElement("Font")>
    Public Property FontText As String
        Get
            Return FS_Format.fromFont(_Font)
        End Get
        Set(value As String)
            _Font = FS_Format.toFont(value)
        End Set
    End Property

End Class

Namespace ControlProperties

    ''' <summary>
    ''' Holds the kinds of control. The designer, the generator and the store each grew their own
    ''' names for them; every name of one kind has the same value.
    ''' </summary>
    Public Class ControlProperties
        Public Enum ControlTypes
            Label = 1
            cLabel = 1
            LinkLabel = 2
            cLinkLabel = 2
            Button = 3
            cButton = 3
            TextBox = 4
            cTextBox = 4
            ComboBox = 5
            cComboBox = 5
            RichTextBox = 6
            RichText = 6
            cTextBoxRTF = 6
            CheckBox = 7
            cCheckBox = 7
            DataGrid = 8
            Grid = 8
            cDataGridView = 8
            RelatedElement = 9
            crelatedEFControl = 9
            ListView = 10
            cListView = 10
        End Enum
    End Class

    ''' <summary>
    ''' The common base of the concrete control definitions. RefreshControlFromCD is shared, so a
    ''' designer panel hears the changes of every control and picks its own by control ID.
    ''' </summary>
    Public MustInherit Class CD
        Inherits I_ControlProperties

        Public Shared Event RefreshControlFromCD(pControlID As Integer)

        Protected Sub New(pType As ControlProperties.ControlTypes, pName As String, pWidth As Integer, pHeight As Integer)
            MyBase.New(pType, pName, pWidth, pHeight)
        End Sub

        Friend Shared Sub RaiseRefresh(pControlID As Integer)
            RaiseEvent RefreshControlFromCD(pControlID)
        End Sub

    End Class

End Namespace
