Imports eaFormslibrary
Imports eaFormsGenerator.FGPanel
Imports VelriNex.util

Namespace FGControls
    ''' <summary>
    ''' Rich-text field: a RichTextBox (rtb) in a user control. The dialogs place it as an editor;
    ''' FG_Panel builds it bound to a datasource of the panel's item. Notes, and tagged values when
    ''' TaggedValueAsRTF is set, are kept as RTF; other fields as plain text.
    ''' </summary>
    Friend Class FG_RichTextBox
        Inherits UserControl
        Implements I_FG_Control

        ''' <summary>
        ''' The inner box that holds the text; myRTF reads and writes its Rtf directly, with no
        ''' conversion to or from the repository format.
        ''' </summary>
        Friend WithEvents rtb As New RichTextBox With {.Dock = DockStyle.Fill}
        Public Property myCD As I_ControlProperties
        Public Property myFont As Font
        Public Property myText As String = ""
        Public Property myToolTip As String = ""
        Public Property myAutosize As Boolean = False
        Public Property Selected As Boolean = False
        Public Property ManFlag As Boolean = False
        Public Property MandatoryNotEntered As Boolean = False Implements I_FG_Control.MandatoryNotEntered
        Public Shadows Property Name As String = "FG_RichTextBox" Implements I_FG_Control.Name
        Private myPanel As FG_Panel = Nothing
        ''' <summary>
        ''' Set once in the constructor; it decides whether RefreshControl converts the stored value
        ''' to RTF and whether UpdateElement writes Rtf or plain Text.
        ''' </summary>
        Private myIsRTF As Boolean = True
        Private myDatasource As String = ""
        Private myDefaultValue As String = ""

        ''' <summary>
        ''' The rich text as RTF.
        ''' </summary>
        Public Property myRTF As String
            Get
                Return rtb.Rtf
            End Get
            Set(value As String)
                rtb.Rtf = value
            End Set
        End Property

        ''' <summary>
        ''' Adds only the inner box; the panel, datasource and default are set by the other
        ''' constructor, which RefreshControl and UpdateElement rely on.
        ''' </summary>
        Public Sub New()
            Controls.Add(rtb)
        End Sub

        Friend Sub New(pPanel As Panel, pCD As I_ControlProperties, pTipsRequired As Boolean, pTaggedValueAsRTF As Boolean)
            Me.New()
            Try
                myPanel = pPanel
                myCD = pCD
                MyBase.Name = pCD.name
                ' The shadowed Name is a separate property from the control's own Name, so both
                ' are assigned to the definition's name.
                Name = pCD.name
                Location = New Point(pCD.x, pCD.y)
                Size = ControlSupportFunctions.CheckMinSize(New Size(pCD.width, pCD.height))
                Anchor = eaFormslibrary.support.ControlSupport.setAnchorValue(pCD.anchor)
                ' Alpha is forced to 255, so any transparency in the configured colours is
                ' ignored.
                rtb.BackColor = Color.FromArgb(255, pCD.BackColor)
                rtb.ForeColor = Color.FromArgb(255, pCD.ForeColor)
                rtb.Font = pCD.Font
                Enabled = pCD.enabled
                TabIndex = pCD.taborder
                ' Text-field members of the rich-text definition, read late-bound.
                Dim lCD As Object = pCD
                ' If the definition lacks one of these members, the late-bound read throws; the
                ' exception is logged, and the remaining setup, including RefreshControl, is
                ' skipped.
                ManFlag = lCD.Mandatory
                rtb.ReadOnly = lCD.isReadOnly Or myPanel.LockedItem
                myDatasource = lCD.Datasource
                myDefaultValue = lCD.DefaultValue
                ' For example, "element.Notes" gives RTF, "TV.Review" gives RTF only when
                ' pTaggedValueAsRTF is True, and "element.Name" gives plain text.
                myIsRTF = myDatasource.EndsWith(".Notes") OrElse (myDatasource.StartsWith("TV.") And pTaggedValueAsRTF)
                myToolTip = pCD.tooltip
                If pTipsRequired Then
                    Dim lToolTip As New ToolTip
                    lToolTip.SetToolTip(rtb, myToolTip)
                End If
                ' Loads the initial value, so a new control shows the item's stored text or the
                ' default.
                RefreshControl()
            Catch ex As Exception
                PririLia.xeaLogger.reportException("New FG_RichTextBox exception", ex.ToString)
            End Try
        End Sub

        Friend Sub RefreshControl() Implements I_FG_Control.RefreshControl
            Try
                Dim lValue As String = myPanel.EAItem.getValue(EFCP.eaf_Repository, myDatasource)
                ' The default replaces an empty stored value on every refresh, not only the first
                ' one.
                If lValue = "" Then lValue = myDefaultValue
                If myIsRTF Then
                    ' The stored value is converted from the repository's format to RTF;
                    ' UpdateElement writes rtb.Rtf back with the RTF flag set.
                    rtb.Rtf = TextConversion.convertEA2RTF(EFCP.eaf_Repository, lValue)
                Else
                    rtb.Text = lValue
                End If
                ' The lock is reapplied on each refresh; nothing here clears ReadOnly again.
                If myPanel.LockedItem Then rtb.ReadOnly = True
            Catch ex As Exception
                PririLia.xeaLogger.reportException("FG_RichTextBox refresh exception", ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Like FG_TextBox: a locked item counts as saved; an empty mandatory field returns False.
        ''' </summary>
        Friend Function UpdateElement() As Boolean Implements I_FG_Control.UpdateElement
            Try
                If myPanel.LockedItem Then Return True
                ' The check uses the plain Text, so RTF that holds only formatting still counts as
                ' empty.
                If ManFlag And rtb.Text = "" Then
                    MandatoryNotEntered = True
                    Return False
                End If
                ' The last argument tells setValue whether the value is RTF, matching the choice
                ' made in the constructor.
                Return myPanel.EAItem.setValue(EFCP.eaf_Repository, myDatasource, If(myIsRTF, rtb.Rtf, rtb.Text), myIsRTF)
            Catch ex As Exception
                PririLia.xeaLogger.reportException("FG_RichTextBox update exception", ex.ToString)
            End Try
            ' Reached only after an exception was logged.
            Return False
        End Function

        ''' <summary>
        ''' Implements the interface's dispose by calling the base Dispose.
        ''' </summary>
        Friend Overloads Sub dispose() Implements I_FG_Control.dispose
            MyBase.Dispose()
        End Sub
    End Class

    ''' <summary>
    ''' The rich-text field under the name two dialogs' designers use.
    ''' </summary>
    Friend Class eafRichTextBox
        Inherits FG_RichTextBox
    End Class
End Namespace
