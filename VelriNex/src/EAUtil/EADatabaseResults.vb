Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Text.RegularExpressions
Imports System.Collections.Specialized
Imports PririLia

Namespace EAUtil
''' <summary>
''' Support for handling the XML strings representing database results from EA returned by the SQLQuery method of the Repository
''' </summary>
Public Class EADatabaseResults

    ''' <summary>
    ''' Returns a collection of all text between specified tokens
    ''' </summary>
    ''' <param name="source">Text to search</param>
    ''' <returns>Collection of strings between tokens</returns>
    Public Shared Function findTextBetween(ByVal source As String, ByVal startString As String, ByVal endString As String) As StringCollection
        Dim matchCol As MatchCollection
        Dim rtnSC As New StringCollection
        Try
            ' The tokens go into the regex unescaped, so they must not contain regex
            ' metacharacters. The lazy group stops at the nearest end token. "." does not match
            ' newlines, so content spanning lines is not captured.
            Dim fixedPattern As String = startString & "(.+?)" & endString

            Dim rightChunks As New Regex(fixedPattern)
            matchCol = rightChunks.Matches(source)

            For Each m As Match In matchCol
                If m.Success Then
                    ' "+" needs at least one character, so empty tag content never produces an
                    ' entry.
                    If m.Groups(1).Value <> "" Then
                        rtnSC.Add(m.Groups(1).Value)
                    End If
                End If
            Next
        Catch ex As Exception
            ' On error, the matches collected so far are returned.
            xeaLogger.reportException("VelriNex Type Conversion  -Exception in findTextBetween", ex.ToString)
        End Try
        Return rtnSC
    End Function
    ''' <summary>
    ''' Find and return first element in the collection of strings between tokens
    ''' </summary>
    ''' <param name="source">Text to search</param>
    ''' <returns>first string between the tokens, and empty string if there is no string between the tokens</returns>
    Public Shared Function findFirstTextBetween(ByVal source As String, ByVal startString As String, ByVal endString As String) As String
        Try
            ' find first non-empty value that matched the start and end - if any
            Dim gsc As StringCollection = findTextBetween(source, startString, endString)
            ' "" covers both a missing tag and no non-empty match, so callers cannot tell the two
            ' apart.
            If gsc.Count = 0 Then Return ""  ' None found
            Dim wkss As String = gsc.Item(0)
            Return gsc.Item(0)
        Catch ex As Exception
            xeaLogger.reportException("VelriNex Type Conversion  - findFirstTextBetween exception", ex.ToString)
        End Try
        Return ""
    End Function

    Private Sub New()

    End Sub

End Class
End Namespace
