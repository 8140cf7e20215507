Option Strict Off
Option Explicit On

Imports PririLia

Namespace EAUtil
''' <summary>
''' System level information for the local EA model
''' </summary>
Public Class EAModelReference
    ''' <summary>
    ''' Build a collection of authours from the EA model
    ''' </summary>
    ''' <returns>ArrayList of Author names</returns>
    Public Shared Function getListOfAuthors(ByVal pRepository As EA.Repository) As ArrayList
        Dim rtnAR As New ArrayList
        ' A null repository gives an empty list rather than an exception, so callers can always
        ' iterate the result.
        If pRepository Is Nothing Then Return rtnAR
        Try
            rtnAR.Clear()
            ' Any failure part way through is logged, and the names collected up to that point are
            ' still returned.
            For Each nextAuth As EA.Author In pRepository.Authors
                rtnAR.Add(nextAuth.Name)
            Next
        Catch ex As Exception
            xeaLogger.reportException("getListOfAuthors exception", ex.ToString)
        End Try
        Return rtnAR
    End Function
    ''' <summary>
    ''' Build a collection of users from the EA model
    ''' </summary>
    ''' <returns>ArrayList of User names</returns>
    Public Shared Function getListOfUsers(ByVal pRepository As EA.Repository) As ArrayList
        Dim rtnAR As New ArrayList
        If pRepository Is Nothing Then Return rtnAR
        Try
            Dim sqlStr As String
            rtnAR.Clear()
            sqlStr = "select UserLogin FROM T_SECUSER"
            ' MySQL gets the lower-case table name; every other database type gets the upper-case
            ' form.
            If EADatabaseSupportFunctions.databaseType(pRepository) = EADatabaseSupportFunctions.dbmsType.dbmsMySql Then
                'SQL statement uses lower case table name
                sqlStr = "select UserLogin FROM t_secuser"
            End If
            Dim ars As String = pRepository.SQLQuery(sqlStr)
            ' Each <Row> element in the SQLQuery XML is one user. A row with no UserLogin value
            ' adds an empty string.
            For Each nextrow As String In EADatabaseResults.findTextBetween(ars, "<Row>", "</Row>")
                Dim nextname As String = EADatabaseResults.findFirstTextBetween(nextrow, "<UserLogin>", "</UserLogin>")
                rtnAR.Add(nextname)
            Next
        Catch ex As Exception
            xeaLogger.reportException("getListOfUsers exception", ex.ToString)
        End Try

        Return rtnAR
    End Function

    Private Sub New()

    End Sub

End Class
End Namespace
