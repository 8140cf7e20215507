Imports System.ComponentModel
Imports System.Xml.Serialization
Imports eaFormslibrary.FormStore

Namespace ControlProperties

    ''' <summary>
    ''' A label, link label or button: the text shown, its alignment, border and background image.
    ''' </summary>
    Public MustInherit Class TextDisplayCD
        Inherits CD

        ''' <summary>
        ''' Backing fields let each setter call Changed(), which raises the shared
        ''' CD.RefreshControlFromCD with this control's ControlID so the designer redraws it; the
        ''' plain auto-properties of the concrete classes below raise no such event.
        ''' </summary>
        Private _DisplayText As String = ""
        ''' <summary>
        ''' Alignment is kept as text; labels and link labels start at "MiddleLeft", and
        ''' ButtonProperties changes it to "MiddleCenter" in its constructor.
        ''' </summary>
        Private _TextAlign As String = "MiddleLeft"
        Private _BorderStyle As String = "None"
        Private _BackImage As Image = Nothing

        ''' <summary>
        ''' Protected, so a TextDisplayCD is only created through a concrete subclass, which passes
        ''' its control type, default name and default size on to I_ControlProperties.
        ''' </summary>
        Protected Sub New(pType As ControlProperties.ControlTypes, pName As String, pWidth As Integer, pHeight As Integer)
            MyBase.New(pType, pName, pWidth, pHeight)
        End Sub

        <Category("Appearance"), Description("Text shown on the control")>
        Public Property DisplayText As String
            Get
                Return _DisplayText
            End Get
            Set(value As String)
                _DisplayText = value
                ' Every visual setter ends this way, so one edit in the property grid gives
                ' exactly one refresh for this ControlID.
                Changed()
            End Set
        End Property

        <Category("Appearance"), Description("TopLeft, MiddleLeft, MiddleCenter, BottomRight ...")>
        Public Property TextAlign As String
            Get
                Return _TextAlign
            End Get
            Set(value As String)
                _TextAlign = value
                Changed()
            End Set
        End Property

        <Category("Appearance"), Description("None, FixedSingle or Fixed3D")>
        Public Property BorderStyle As String
            Get
                Return _BorderStyle
            End Get
            Set(value As String)
                _BorderStyle = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the Image object out of the file; BackImageText below carries it as text
        ''' instead.
        ''' </summary>
        <Category("Appearance"), XmlIgnore()>
        Public Property BackImage As Image
            Get
                Return _BackImage
            End Get
            Set(value As Image)
                _BackImage = value
                Changed()
            End Set
        End Property

        ''' <summary>
        ''' Written as the XML element "BackImage". The getter converts the current image with
        ''' FS_Format.fromImage. The setter stores straight into the field without Changed(), so
        ''' loading a definition raises no redraw for each control.
        ''' </summary>
        <Browsable(False), XmlElement("BackImage")>
        Public Property BackImageText As String
            Get
                Return FS_Format.fromImage(_BackImage)
            End Get
            Set(value As String)
                _BackImage = FS_Format.toImage(value)
            End Set
        End Property
    End Class

    Public Class LabelProperties
        Inherits TextDisplayCD
        Public Sub New()
            ' 100 by 20 repeats the base defaults, so a new label has the same size as an unset
            ' control.
            MyBase.New(ControlProperties.ControlTypes.Label, "Label", 100, 20)
        End Sub
    End Class

    Public Class LinkLabelProperties
        Inherits TextDisplayCD
        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.LinkLabel, "LinkLabel", 100, 20)
        End Sub
        <Category("Data"), Description("The link; when empty the value of URLArgument is the link")>
        Public Property LinkURL As String = ""
        <Category("Data"), Description("Item field whose value is added to the link as ?value")>
        Public Property URLArgument As String = "Optionally selected argument"
    End Class

    Public Class ButtonProperties
        Inherits TextDisplayCD
        Public Sub New()
            ' Buttons are 25 high, not 20. addBasicButton relies on this when it places buttons 35
            ' above the form's bottom edge, leaving 10 pixels below them.
            MyBase.New(ControlProperties.ControlTypes.Button, "Button", 100, 25)
            ' This goes through the property, so Changed() already fires inside the constructor,
            ' while ControlID still has its default of 0.
            TextAlign = "MiddleCenter"
        End Sub
        ''' <summary>
        ''' addBasicButton in FormDefinition sets both Action and DisplayText to "Save" or "Cancel"
        ''' for the two basic buttons.
        ''' </summary>
        <Category("Data"), Description("What the button does, e.g. Save, Cancel, Run script, Next Form")>
        Public Property Action As String = "Save"
        <Category("Data")>
        Public Property DefaultValue As String = ""
        <Category("Data"), Description("Optional ""JScript""/""VBScript"" prefix; the entry point is main")>
        Public Property Script As String = ""
        <Category("Data")>
        Public Property TargetParentStereotype As String = ""
        <Category("Data")>
        Public Property TargetChildStereotype As String = ""
        <Category("Data")>
        Public Property NextPackageGUID As String = ""
        <Category("Data")>
        Public Property NextPackageName As String = ""
        <Category("Data"), Description("Name of the form definition opened by Next Form")>
        Public Property NextFormName As String = ""
    End Class

    Public Class CheckBoxProperties
        Inherits CD

        ''' <summary>
        ''' CheckBoxProperties derives from CD directly, not from TextDisplayCD. It therefore
        ''' repeats DisplayText and TextAlign with their own fields and has no border style or
        ''' background image.
        ''' </summary>
        Private _DisplayText As String = ""
        Private _TextAlign As String = "MiddleLeft"

        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.CheckBox, "CheckBox", 100, 20)
        End Sub

        <Category("Appearance"), Description("Text shown; when empty the tagged value name")>
        Public Property DisplayText As String
            Get
                Return _DisplayText
            End Get
            Set(value As String)
                _DisplayText = value
                Changed()
            End Set
        End Property

        <Category("Appearance")>
        Public Property TextAlign As String
            Get
                Return _TextAlign
            End Get
            Set(value As String)
                _TextAlign = value
                Changed()
            End Set
        End Property

        <Category("Data"), Description("The item field, e.g. element.Locked or a tagged value")>
        Public Property Datasource As String = ""
        <Category("Data"), Description("State used when the field holds no value")>
        Public Property DefaultState As Boolean = False
        <Category("Data")>
        Public Property SaveOnChange As Boolean = False
    End Class

    ''' <summary>
    ''' Every data property here is an auto-property, so changing it redraws nothing; only the
    ''' inherited layout and appearance setters raise the refresh.
    ''' </summary>
    Public Class ComboBoxProperties
        Inherits CD
        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.ComboBox, "ComboBox", 120, 21)
        End Sub
        <Category("Data")>
        Public Property Datasource As String = ""
        <Category("Data")>
        Public Property DefaultValue As String = ""
        <Category("Data"), Description("Values offered, as CSV")>
        Public Property ComboListValues As String = ""
        <Category("Data")>
        Public Property ComboListSorted As Boolean = False
        <Category("Data")>
        Public Property Mandatory As Boolean = False
        <Category("Data")>
        Public Property SaveOnChange As Boolean = False
    End Class

    Public Class TextBoxProperties
        Inherits CD

        ''' <summary>
        ''' Unlike ComboBoxProperties, the text box's Datasource setter calls Changed(), so
        ''' rebinding the field redraws the control in the designer.
        ''' </summary>
        Private _Datasource As String = ""
        ''' <summary>
        ''' Uses horizontal alignment names (Left, Center, Right), not the MiddleLeft-style names of
        ''' the label family.
        ''' </summary>
        Private _TextAlign As String = "Left"

        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.TextBox, "TextBox", 120, 20)
        End Sub
        ''' <summary>
        ''' This constructor lets RichTextBoxProperties reuse every text box property while giving
        ''' its own control type, name and size.
        ''' </summary>
        Protected Sub New(pType As ControlProperties.ControlTypes, pName As String, pWidth As Integer, pHeight As Integer)
            MyBase.New(pType, pName, pWidth, pHeight)
        End Sub

        <Category("Data"), Description("The item field, e.g. element.Name")>
        Public Property Datasource As String
            Get
                Return _Datasource
            End Get
            Set(value As String)
                _Datasource = value
                Changed()
            End Set
        End Property

        <Category("Appearance"), Description("Left, Center or Right")>
        Public Property TextAlign As String
            Get
                Return _TextAlign
            End Get
            Set(value As String)
                _TextAlign = value
                Changed()
            End Set
        End Property

        <Category("Data")>
        Public Property DefaultValue As String = ""
        <Category("Data")>
        Public Property Mandatory As Boolean = False
        <Category("Data")>
        Public Property isReadOnly As Boolean = False
        <Category("Appearance"), Description("None, FixedSingle or Fixed3D")>
        Public Property BorderStyle As String = "Fixed3D"
    End Class

    ''' <summary>A rich text box: a text box whose value is held as RTF.</summary>
    Public Class RichTextBoxProperties
        Inherits TextBoxProperties
        Public Sub New()
            ' Passes RichTextBox (value 6) and a larger 200 by 60 default through the protected
            ' text box constructor.
            MyBase.New(ControlProperties.ControlTypes.RichTextBox, "RichTextBox", 200, 60)
        End Sub
    End Class

    Public Class ListViewProperties
        Inherits CD
        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.ListView, "ListView", 150, 100)
        End Sub
        <Category("Data"), Description("lvActors, lvAttributes, lvElements, lvLinks, lvOperations, lvPackages, lvPostConditions, lvPreConditions, lvTaggedValues, lvConnTags, lvSQL or a collection name")>
        Public Property ListViewType As String = "lvElements"
        ''' <summary>The collection listed: the same as ListViewType.</summary>
        <Browsable(False), XmlIgnore()>
        Public Property Value As String
            Get
                Return ListViewType
            End Get
            Set(value As String)
                ListViewType = value
            End Set
        End Property
        <Category("Data"), Description("For lvLinks: CSV of the connector stereotypes listed (""<All>"" or empty for all)")>
        Public Property ComboListSource As String = ""
        <Category("Data"), Description("For lvSQL: a query returning a column ea_guid")>
        Public Property SQLQuery As String = ""
    End Class

    Public Class RelatedElementProperties
        Inherits CD
        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.RelatedElement, "RelatedElement", 100, 60)
        End Sub
        <Category("Data")>
        Public Property RelatedElementType As String = ""
        <Category("Data")>
        Public Property RelatedElementStereotype As String = ""
        <Category("Data")>
        Public Property RelatedConnectorType As String = ""
        <Category("Data")>
        Public Property RelatedConnectorStereotype As String = ""
        ''' <summary>
        ''' The initializer runs for each new instance, so every new related-element control gets
        ''' its own GUID. XmlSerializer builds the object with the parameterless constructor first,
        ''' so a loaded definition briefly holds a fresh GUID before the stored one replaces it.
        ''' </summary>
        <Category("Data")>
        Public Property GUID As String = getMeASessionGUID()
        <Category("Data")>
        Public Property Mandatory As Boolean = False

        ''' <summary>A new GUID in EA's form, e.g. {0F1E...}.</summary>
        Public Shared Function getMeASessionGUID() As String
            ' Guid.ToString gives 36 characters: 32 hex digits in groups of 8-4-4-4-12. After
            ' upper-casing and adding the braces the result is 38 characters.
            Return "{" & System.Guid.NewGuid().ToString.ToUpper & "}"
        End Function
    End Class

    Public Class DataGridViewProperties
        Inherits CD
        Public Sub New()
            MyBase.New(ControlProperties.ControlTypes.DataGrid, "DataGridView", 150, 100)
        End Sub
        <Category("Data"), Description("Rows and columns of the grid"), TypeConverter(GetType(ExpandableObjectConverter))>
        Public Property DGDefinition As New DGDefinition
        <Category("Data")>
        Public Property isReadOnly As Boolean = False
        <Category("Data"), Description("Save and close the form before a row's own form opens")>
        Public Property SaveOnChange As Boolean = False
    End Class

    ''' <summary>What a data grid shows: the rows (triplets) and the ordered columns.</summary>
    Public Class DGDefinition
        ''' <summary>
        ''' Also expandable, so ElementType, MainStereotype and Stereotype can be edited as nested
        ''' entries of the grid definition.
        ''' </summary>
        <TypeConverter(GetType(ExpandableObjectConverter))>
        Public Property triplets As New DGTarget
        ''' <summary>
        ''' The list order is the column order, and a new definition starts with no columns.
        ''' </summary>
        Public Property columns As New List(Of DGColumn)
        ''' <summary>ColumnName of the column the rows are sorted by.</summary>
        Public Property SortColumn As String = ""
        Public Overrides Function ToString() As String
            ' The property grid shows this as the collapsed summary, for example "0 columns" for a
            ' new grid or "3 columns" after three are added.
            Return columns.Count & " columns"
        End Function
    End Class

    ''' <summary>The rows of a data grid.</summary>
    Public Class DGTarget
        ''' <summary>An element type, "Attribute" or "EA Search".</summary>
        Public Property ElementType As String = ""
        ''' <summary>Required stereotype ("" for all), or the search term for "EA Search".</summary>
        Public Property MainStereotype As String = ""
        ''' <summary>The search name for "EA Search".</summary>
        Public Property Stereotype As String = ""
        Public Overrides Function ToString() As String
            ' Shows the element type as the collapsed summary; a new target shows "".
            Return ElementType
        End Function
    End Class

    ''' <summary>A column of a data grid.</summary>
    Public Class DGColumn
        ''' <summary>
        ''' SortColumn in DGDefinition names a column by this value, so renaming a column also means
        ''' updating SortColumn.
        ''' </summary>
        Public Property ColumnName As String = ""
        ''' <summary>Tagged value, element field or attribute field shown.</summary>
        Public Property DataField As String = ""
        ''' <summary>DGXB check box, DGCB combo box, DGTB (or anything else) text.</summary>
        Public Property columnType As String = "DGTB"
        Public Property ComboBoxDatavalues As String = ""
        Public Property ComboBoxDefaultValue As String = ""
        Public Property isReadOnly As Boolean = False
        ''' <summary>
        ''' Default column width of 50, set separately for each column.
        ''' </summary>
        Public Property width As Integer = 50
    End Class

End Namespace
