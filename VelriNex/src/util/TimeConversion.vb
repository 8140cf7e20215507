Namespace util

Public Class TimeConversion

    ''' <summary>
    ''' This is a 24-hour time followed by day, month and a four-digit year.
    ''' </summary>
    Friend Const dateFormatString As String = "HH:mm:ss dd/MM/yyyy"

    Public Shared Function convertDateToString(ByVal pDate As DateTime) As String
        Try
            ' The / and : separators come from the invariant culture here, as they do when
            ' parsing.
            Dim returnDateString As String = pDate.ToString(TimeConversion.dateFormatString, System.Globalization.CultureInfo.InvariantCulture)
            Return returnDateString
        Catch ex As Exception
            PririLia.xeaLogger.reportException("VelriNex Type Conversion - convertDateToString exception", ex.ToString)
        End Try
        ' This fallback has no date part, so convertstringtodate will not accept it.
        Return "00:00:00"
    End Function

    ''' <summary>
    ''' This converts the string in EAs fixed date format into a .Net date
    ''' </summary>
    ''' <param name="pdate">string date of the following form - HH:mm:ss dd/MM/yyyy</param>
    ''' <returns>date time</returns>
    Public Shared Function convertstringtodate(ByVal pdate As String) As DateTime
        Dim returnDateTime As DateTime = DateTime.Now
        Try
            ' Null, empty or mismatched text makes TryParseExact set DateTime.MinValue, so Now
            ' is restored when the parse fails.
            If Not DateTime.TryParseExact(pdate, TimeConversion.dateFormatString, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, returnDateTime) Then
                returnDateTime = DateTime.Now
            End If
        Catch ex As Exception
            returnDateTime = DateTime.Now
        End Try
        Return returnDateTime
    End Function

    Private Sub New()

    End Sub

End Class
End Namespace
