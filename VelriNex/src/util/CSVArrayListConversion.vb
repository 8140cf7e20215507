Imports System.Text

Namespace util
''' <summary>
''' Conversions between lists of strings and their comma-separated text. An item holding a comma,
''' a double quote or outer spaces is written in double quotes, with its quotes doubled.
''' </summary>
Public Class CSVArrayListConversion

    ''' <summary>
    ''' Writes the items as one CSV line; convertComplexCSVtoArrayList reads it back.
    ''' </summary>
    Public Shared Function convertArrayListIntoCSV(ByVal pList As ArrayList) As String
        Dim lItems As New List(Of String)
        If pList Is Nothing Then Return ""
        For Each lItem As Object In pList
            Dim s As String = CStr(lItem)
            If s.IndexOfAny({","c, """"c}) >= 0 Or s <> s.Trim Then
                s = """" & s.Replace("""", """""") & """"
            End If
            lItems.Add(s)
        Next
        Return String.Join(",", lItems)
    End Function

    ''' <summary>
    ''' Reads a CSV line whose items may be quoted and hold commas. Spaces around unquoted items
    ''' are dropped; an empty text gives an empty list.
    ''' </summary>
    Public Shared Function convertComplexCSVtoArrayList(ByVal pCSV As String) As ArrayList
        Dim lResult As New ArrayList
        If pCSV Is Nothing OrElse pCSV.Trim = "" Then Return lResult
        Dim lItem As New StringBuilder
        Dim lQuoted As Boolean = False
        Dim lInQuotes As Boolean = False
        Dim i As Integer = 0
        While i <= pCSV.Length
            Dim c As Char = If(i < pCSV.Length, pCSV(i), ","c)
            If lInQuotes Then
                If c = """"c Then
                    If i + 1 < pCSV.Length AndAlso pCSV(i + 1) = """"c Then
                        lItem.Append(c)
                        i += 1
                    Else
                        lInQuotes = False
                    End If
                ElseIf i = pCSV.Length Then
                    lInQuotes = False
                    Continue While
                Else
                    lItem.Append(c)
                End If
            ElseIf c = ","c Then
                lResult.Add(If(lQuoted, lItem.ToString, lItem.ToString.Trim))
                lItem.Clear()
                lQuoted = False
            ElseIf c = """"c And lItem.ToString.Trim = "" Then
                lItem.Clear()
                lQuoted = True
                lInQuotes = True
            ElseIf Not (lQuoted And c = " "c) Then
                lItem.Append(c)
            End If
            i += 1
        End While
        Return lResult
    End Function

    ''' <summary>
    ''' Splits a plain comma-separated list into trimmed items; an empty text gives no items.
    ''' </summary>
    Public Shared Function convertCSV2Array(ByVal pCSV As String) As String()
        If pCSV Is Nothing OrElse pCSV.Trim = "" Then Return New String() {}
        Return pCSV.Split(","c).Select(Function(s) s.Trim).ToArray
    End Function

    Private Sub New()
    End Sub

End Class
End Namespace
