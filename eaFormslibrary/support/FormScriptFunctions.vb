' Runs a script against an EA element through the Windows Script Control. The repository, the
' element and, for package elements, the matching package are exposed to the script as named
' objects. The script may begin with a language prefix, and its main routine is called with no
' arguments. True is returned only when main ran without an exception. On failure, the script
' control's error details are shown to the user and logged.
Imports PririLia
Imports PririLia.xeaLogger
Imports VelriNex.eafMsgBox
Imports EA
Imports VelriNex
Imports eaFormslibrary.EFCP


Namespace support
Public Class FormScriptFunctions
    Public Shared Function RunPreloadScript(pElement As EA.Element, ByVal pScript As String) As Boolean
        Try
            Dim sc As New MSScriptControl.ScriptControl()
            Try
                ' A leading "JScript" selects JScript and its 7 characters are cut off, so
                ' "JScript function main()" becomes " function main()". Any other text runs as
                ' VBScript, with a leading "VBScript" removed first.
                If Strings.Left(pScript, 7) = "JScript" Then
                    sc.Language = "JScript"
                    pScript = Strings.Right(pScript, Len(pScript) - 7)
                    pScript.Trim()
                Else
                    If Strings.Left(pScript, 8) = "VBScript" Then
                        sc.Language = "VBScript"
                        pScript = Strings.Right(pScript, Len(pScript) - 8)
                        pScript.Trim()
                    End If
                    sc.Language = "VBScript"
                End If
                ' Reset discards any code and objects left in the control before the new ones are
                ' added.
                sc.Reset()
                ' Text of 10 characters or fewer, counted after the prefix is removed, is not run,
                ' and the function returns False.
                If (pScript.Length > 10) Then
                    sc.AllowUI = True
                    sc.AddObject("Repository", eaf_Repository, True)
                    sc.AddObject("Element", pElement, True)
                    If (pElement.Type = "Package") Then
                        Dim myPackage As EA.Package
                        myPackage = eaf_Repository.GetPackageByGuid(pElement.ElementGUID)
                        sc.AddObject("Package", myPackage, True)
                    End If
                    sc.AddCode(pScript)
                    Dim myResult As Object = New Object()
                    Dim myParams As Object() = New Object() {}
                    ' The script must define main. Its return value is only written to the log.
                    myResult = sc.Run("main", myParams)
                    xeaLogger.write("my script control result = " & myResult, 0, "")
                    Return True
                End If
            Catch ex As Exception
                Dim myErrorMessage As String = ""
                ' sc.Error describes the script control's last error, so a compile or runtime
                ' failure is reported with its source, line and column.
                With sc.Error
                    myErrorMessage = myErrorMessage & "Source:" & .Source & vbCrLf
                    myErrorMessage = myErrorMessage & "Description:" & .Description & vbCrLf
                    myErrorMessage = myErrorMessage & "Line: " & .Line & "Column: " & .Column & vbCrLf
                    myErrorMessage = myErrorMessage & "Text:" & .Text & vbCrLf
                    myErrorMessage = myErrorMessage & "Help File:" & .HelpFile & vbCrLf
                    myErrorMessage = myErrorMessage & "Help Context:" & .HelpContext & vbCrLf
                End With
                say(myErrorMessage, vbOKOnly, vbExclamation, "Script error", 0)
                reportException("Exception running my script " & ex.ToString & " Script error message " & myErrorMessage, "")
            End Try

        Catch ex As Exception
            reportException(ex.ToString(), "")
        End Try
        Return False

    End Function

End Class
End Namespace
