Namespace FGControls
''' <summary>
''' EAException - general exception which is thrown on exception for any Enterprise Architect transaction exception;
''' </summary>
''' <remarks>General (when in doubt) use this exception type</remarks>
<System.Serializable()> _
Friend Class EAException
    Inherits Exception
    Public Sub New()
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' Keeps the original repository failure as InnerException.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub
    ''' <summary>
    ''' Needed to rebuild the exception when deserialized, for example when crossing an AppDomain
    ''' boundary.
    ''' </summary>
    <System.Security.SecuritySafeCritical()> _
    Protected Sub New( _
            ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class

End Namespace
