' Stand-in for the script control (COM "Microsoft Script Control"), not the real component: JScript
' runs on the Jint engine; VBScript has no engine here, so running it raises an error.
Imports Jint

Public Class ScriptControl
    Private _engine As Engine
    Private _jsCode As String
    Private ReadOnly _error As New [Error]

    Public Property Language As String = "VBScript"
    Public Property AllowUI As Boolean

    Public ReadOnly Property [Error] As [Error]
        Get
            Return _error
        End Get
    End Property

    Public Sub New()
        Reset()
    End Sub

    ''' <summary>Drops the code and the objects added so far.</summary>
    Public Sub Reset()
        ' Member names are matched as COM does, ignoring case.
        _engine = New Engine(Sub(o)
                                 o.Interop.TypeResolver = New Runtime.Interop.TypeResolver With {.MemberNameComparer = StringComparer.OrdinalIgnoreCase}
                                 o.AllowClr()
                             End Sub)
        _jsCode = ""
        _error.Clear()
    End Sub

    ''' <summary>Makes a .NET object visible to the script under Name.</summary>
    Public Sub AddObject(Name As String, [Object] As Object, Optional AddMembers As Boolean = False)
        _engine.SetValue(Name, [Object])
    End Sub

    ''' <summary>Adds code; JScript global code runs at once, as in the script control. Other languages
    ''' have no engine here, and Run reports that.</summary>
    Public Sub AddCode(Code As String)
        If Not IsJScript() Then Return
        Guard(Sub() _engine.Execute(Code), Code)
        _jsCode &= Code & vbLf
    End Sub

    ''' <summary>Calls the procedure with the parameters and returns its result (Nothing for none).</summary>
    Public Function Run(ProcedureName As String, ParamArray Parameters As Object()) As Object
        If Not IsJScript() Then
            _error.Set("ScriptControl", "No " & Language & " engine is available here; only JScript runs.", 0, 0, "")
            Throw New NotSupportedException(_error.Description)
        End If
        Dim result As Object = Nothing
        Guard(Sub() result = _engine.Invoke(ProcedureName, If(Parameters, New Object() {})).ToObject())
        Return result
    End Function

    Private Function IsJScript() As Boolean
        Return String.Equals(Language, "JScript", StringComparison.OrdinalIgnoreCase) OrElse
               String.Equals(Language, "JavaScript", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>Runs a script action; on failure fills Error (position and text of the line) and rethrows.</summary>
    Private Sub Guard(action As Action, Optional code As String = Nothing)
        _error.Clear()
        Try
            action()
        Catch ex As Exception
            Dim js = TryCast(ex, Runtime.JavaScriptException)
            Dim where = Text.RegularExpressions.Regex.Match(ex.Message & " " & js?.JavaScriptStackTrace, "<anonymous>:(\d+):(\d+)")
            Dim line = If(where.Success, CInt(where.Groups(1).Value), 0)
            Dim lines = If(code, _jsCode).Split(ChrW(10))
            _error.Set(If(js IsNot Nothing AndAlso js.Error.ToString().StartsWith("SyntaxError"), "JScript compilation error", "JScript runtime error"),
                       ex.Message, line, If(where.Success, CInt(where.Groups(2).Value), 0), If(line > 0 AndAlso line <= lines.Length, lines(line - 1).TrimEnd(ChrW(13)), ""))
            Throw
        End Try
    End Sub
End Class

''' <summary>The last script error, as the script control reports it.</summary>
Public Class [Error]
    Public Property Source As String = ""
    Public Property Description As String = ""
    Public Property Line As Integer
    Public Property Column As Integer
    Public Property Text As String = ""
    Public Property HelpFile As String = ""
    Public Property HelpContext As Integer
    Public Property Number As Integer

    Public Sub Clear()
        [Set]("", "", 0, 0, "")
        Number = 0
    End Sub

    Friend Sub [Set](pSource As String, pDescription As String, pLine As Integer, pColumn As Integer, pText As String)
        Source = pSource : Description = pDescription : Line = pLine : Column = pColumn : Text = pText
        If pDescription <> "" Then Number = 1
    End Sub
End Class
