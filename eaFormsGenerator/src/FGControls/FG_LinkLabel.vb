Option Explicit On

Imports PririLia
Imports eaFormslibrary
Imports eaFormslibrary.ControlProperties
Imports eaFormsGenerator.FGPanel

Namespace FGControls
''' <summary>
''' Link label whose target comes either from a fixed URL or from a value read off the panel's item.
''' The link is rebuilt on refresh and opened with the shell when the control is clicked.
''' </summary>
Friend Class FG_LinkLabel
    Inherits LinkLabel
    Implements I_FG_Control

#Region "Class_properties"
    ''' <summary>
    ''' Panel that owns this control. Its EAItem supplies the argument values used to build the
    ''' link.
    ''' </summary>
    Private myPanel As FG_Panel = Nothing
    Public Property Name As String = "myNAME" _
   Implements I_FG_Control.Name

    ''' <summary>
    ''' Properties kept after construction, because refreshControl rebuilds the link from LinkURL
    ''' and URLArgument.
    ''' </summary>
    Public Property myCD As LinkLabelProperties
#End Region

#Region "Class_methods"
    Friend Sub dispose() _
   Implements I_FG_Control.dispose

        MyBase.Dispose()

    End Sub
#End Region

    Public Sub New(ByRef pPanel As FG_Panel, pCD As LinkLabelProperties, pFormToolTip As ToolTip)

        Try
            myPanel = pPanel
            Name = pCD.name
            myCD = pCD
            TextAlign = support.ControlSupport.getContentAlign(myCD.TextAlign)
            BackColor = Color.FromArgb(255, pCD.BackColor)
            LinkColor = Color.FromArgb(255, pCD.ForeColor)
            Font = pCD.Font
            Location = New Point(pCD.x, pCD.y)
            AutoSize = pCD.autosize
            Enabled = pCD.enabled
            Anchor = support.ControlSupport.setAnchorValue(pCD.anchor)
            TabIndex = pCD.taborder
            Size = ControlSupportFunctions.CheckMinSize(New Size(pCD.width, pCD.height))
            BorderStyle = support.ControlSupport.getBorderStyleInControl(pCD.BorderStyle)
            Text = pCD.DisplayText
            TextAlign = support.ControlSupport.getContentAlign(pCD.TextAlign)

            ' If there is no LinkURL, the item value itself is the whole link. Otherwise the value
            ' is appended as a query only when an argument other than the placeholder text has
            ' been chosen. Example: LinkURL "page" with an argument whose value is "42" gives
            ' "page?42".
            Dim link As String = myCD.LinkURL
            If link = "" Then
                link = myPanel.EAItem.getValue(eaf_Repository, myCD.URLArgument)
            Else
                If Not myCD.URLArgument = "" AndAlso Not myCD.URLArgument = "Optionally selected argument" Then
                    link = link & "?" & myPanel.EAItem.getValue(eaf_Repository, myCD.URLArgument)
                End If
            End If

            ' The link area starts at character 0 and covers as many characters as the link string
            ' has. The link string is also stored as LinkData, which the click handler reads back.
            Links.Add(0, Len(link), link)  ' the whole text string is linked.

            If Not pCD.BackImage Is Nothing Then
                Me.BackgroundImage = pCD.BackImage
                Me.BackgroundImageLayout = ImageLayout.Stretch
            End If

            ' Clicking anywhere on the control opens the link, not only clicking the linked text.
            AddHandler Me.Click, AddressOf Me.LinkLabel_Click

            If Not pFormToolTip Is Nothing Then
                pFormToolTip.SetToolTip(Me, myCD.tooltip)
            End If

        Catch ex As Exception
            XEALogger.reportException("New link label exception", ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the first link's LinkData and passes it to Process.Start, so the shell opens it with
    ''' whatever program is associated with it. If there are no links, the click does nothing.
    ''' </summary>
    Private Sub LinkLabel_Click(sender As Object, e As MouseEventArgs)

        Dim linklbl As FG_LinkLabel
        Try
            linklbl = DirectCast(sender, FG_LinkLabel)

            If linklbl.Links.Count > 0 Then
                Dim target = CStr(linklbl.Links(0).LinkData)

                If target IsNot Nothing Then
                    System.Diagnostics.Process.Start(target)
                End If
            End If
        Catch ex As Exception
            XEALogger.reportException("LinkLabel_Click exception ", ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Rebuilds the link from the item's current value, so the target follows changes to the item
    ''' without the control being recreated.
    ''' </summary>
    Friend Sub refreshControl() _
      Implements I_FG_Control.RefreshControl


        Try

            Dim link As String = myCD.LinkURL
            If link = "" Then
                link = myPanel.EAItem.getValue(eaf_Repository, myCD.URLArgument)
            ElseIf Not myCD.URLArgument = "" And Not myCD.URLArgument = "Optionally selected argument" Then
                link = link & "?" & myPanel.EAItem.getValue(eaf_Repository, myCD.URLArgument)
            End If

            ' The old link is cleared first, so exactly one link remains and Links(0) in the click
            ' handler is always the rebuilt one.
            Links.Clear()

            Links.Add(0, Len(link), link)  ' the whole text string is linked.

        Catch ex As Exception
            XEALogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' No user input is written back to the item, so this always reports success.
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

End Class
End Namespace
