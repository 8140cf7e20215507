' Holds a window handle together with a position (x, y), a height and a width, all set once
' through the constructor.
Namespace FBControls
Friend Class ControlInfo
    Public handle As IntPtr
    Public x As Integer
    Public y As Integer
    Public h As Integer
    Public w As Integer
    Public Sub New(ByVal pHandle As IntPtr, ByVal px As Integer, ByVal py As Integer, ByVal ph As Integer, ByVal pw As Integer)
        handle = pHandle
        x = px
        y = py
        h = ph
        w = pw
    End Sub
End Class
End Namespace
