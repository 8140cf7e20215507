' Per-control record kept in a design-time control's Tag. It pairs the control definition CD with
' its ControlID and a selection flag; FB_Panel fills one for each control it draws and matches
' ControlID when a definition is refreshed.
Option Strict Off
Imports eaFormslibrary
Friend Class controlTagProperties
    ' This stores extra information for the control in the tag

    Public Property ControlID() As Integer
        Get
            Return _ControlID
        End Get
        Set(ByVal Value As Integer)
            _ControlID = Value
        End Set
    End Property
    Public Property isSelected() As Boolean
        Get
            Return _isSelected
        End Get
        Set(ByVal Value As Boolean)
            _isSelected = Value
        End Set
    End Property
    Public Property CD() As eaFormslibrary.I_ControlProperties
        Get
            Return _CD
        End Get
        Set(ByVal Value As eaFormslibrary.I_ControlProperties)
            _CD = Value
        End Set
    End Property

    ''' <summary>
    ''' ControlID is stored apart from CD and is not kept in step by these setters; FB_Panel sets
    ''' both when it builds the tag.
    ''' </summary>
    Private _ControlID As Integer
    Private _isSelected As Boolean
    Private _CD As eaFormslibrary.I_ControlProperties
End Class
