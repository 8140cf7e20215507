Option Explicit On
Option Strict On

Imports PririLia
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormsGenerator.FGPanel

Namespace FGControls
''' <summary>
''' Label that is configured once, from a LabelProperties record, when it is built; it has no data
''' of its own to refresh or write back.
''' </summary>
Friend Class FG_Label
    Inherits Label
    Implements I_FG_Control

#Region "Class_properties"
    Public Property Name As String _
      Implements I_FG_Control.Name

#End Region

#Region "Class_methods"
    ''' <summary>
    ''' Passes straight to the base control's Dispose, so the interface member and the Windows Forms
    ''' disposal release the same resources.
    ''' </summary>
    Friend Sub dispose() _
        Implements I_FG_Control.dispose

        MyBase.Dispose()

    End Sub
#End Region

    Public Sub New(pCD As LabelProperties, pFormToolTip As ToolTip)

        Try
            ' Both the inherited Control.Name and the interface Name property are set, so that
            ' lookups through either one find the same name.
            MyBase.Name = pCD.name
            Me.Name = pCD.name
            ' The designer size is passed through CheckMinSize first, so a label drawn too small
            ' in the designer can still be built at a usable size.
            Size = ControlSupportFunctions.CheckMinSize(New Size(pCD.width, pCD.height))
            Location = New Point(pCD.x, pCD.y)
            AutoSize = pCD.autosize
            Enabled = pCD.enabled
            Anchor = support.ControlSupport.setAnchorValue(pCD.anchor)
            TabIndex = pCD.taborder


            ' A transparent back colour needs SupportsTransparentBackColor to be on before it is
            ' assigned. The colour from the properties is then applied with its own alpha kept.
            If VelriNex.util.ColourConversions.isColourTransparent(pCD.BackColor) Then
                SetStyle(ControlStyles.SupportsTransparentBackColor, True)
                BackColor = Color.Transparent
                BackColor = pCD.BackColor
            Else
                ' An opaque colour gets its alpha forced to 255, so any stray alpha bits in the
                ' stored value are ignored.
                BackColor = Color.FromArgb(255, pCD.BackColor)
            End If
            ForeColor = Color.FromArgb(255, pCD.ForeColor)
            Font = pCD.Font
            BorderStyle = support.ControlSupport.getBorderStyleInControl(pCD.BorderStyle)
            Text = pCD.DisplayText
            TextAlign = CType(support.ControlSupport.getContentAlign(pCD.TextAlign), ContentAlignment)

            If Not pCD.BackImage Is Nothing Then
                Me.BackgroundImage = pCD.BackImage
                Me.BackgroundImageLayout = ImageLayout.Stretch
            End If
            If Not pFormToolTip Is Nothing Then
                pFormToolTip.SetToolTip(Me, pCD.tooltip)
            End If

        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so a label whose properties failed part way
            ' through is still returned with every setting made before the failure.
            XEALogger.reportException("New label exception", ex.ToString)
        End Try

    End Sub
#Region "Interface functions"
    ''' <summary>
    ''' Nothing to do, because the label text is fixed at construction.
    ''' </summary>
    Friend Sub refreshControl() _
    Implements I_FG_Control.RefreshControl

    End Sub
    ''' <summary>
    ''' There is no user input to save, so this reports success without doing anything.
    ''' </summary>
    Public Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
        Return True
    End Function

    Private _MandatoryNotEntered As Boolean = False ' not used here but part of the interface.
    ''' <summary>
    ''' Always reads False, and the setter discards its value.
    ''' </summary>
    Public Property MandatoryNotEntered() As Boolean Implements I_FG_Control.MandatoryNotEntered
        Get
            Return _MandatoryNotEntered
        End Get
        Set(ByVal value As Boolean)
            'not applicable
        End Set
    End Property

#End Region


End Class
End Namespace
