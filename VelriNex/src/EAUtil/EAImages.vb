Imports PririLia

Namespace EAUtil
Public Class EAImages
    ''' <summary>
    ''' Return the given imageID for the zero based lookup value in the imageLibrary
    ''' </summary>
    ''' <param name="pRepository">EA.Repository</param>
    ''' <param name="pImagename">Image name</param>
    ''' <returns>ImageID of given name as a long</returns>
    Public Shared Function getImageID(ByVal pRepository As EA.Repository, ByVal pImagename As String) As Long
        Try
            Dim sqlStr As String
            Dim xmlRtn As String
            ' Quotes in the name are doubled so it stays one SQL string literal.
            sqlStr = "select ImageID FROM t_image where (Name = '" & Replace(pImagename, "'", "''") & "' ) "
            xmlRtn = pRepository.SQLQuery(sqlStr)
            ' 0 is returned for an unknown name, a failed query and a non-numeric value alike.
            If xmlRtn.Contains("ImageID") Then
                ' If several images share the name, the ID from the first returned row is used.
                Return CLng(VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(xmlRtn, "<ImageID>", "</ImageID>"))
            Else
                Return 0
            End If
        Catch ex As Exception
            xeaLogger.reportException("VelriNex Repository - getImageID exception", ex.ToString)
        End Try
        Return 0
    End Function
    Private Sub New()

    End Sub

End Class
End Namespace
