Namespace EAUtil
Public Class EADatabaseSupportFunctions
    ''' <summary>
    ''' Provides information about the type of database being used in the data repository.
    ''' </summary>
    Public Enum dbmsType
        ''' <summary>
        ''' Values 0 to 7 are cast from one digit of the connection string, so the order and values
        ''' must stay as they are.
        ''' </summary>
        dbmsMySql = 0
        dbmsMSSQLServer
        dbmsJET
        dbmsOracle
        dbmsPostgreSQL
        dbmsAdaptiveServerAnywhere
        dbmsProgressOpenEdge
        dbmsAccess2007
        ''' <summary>
        ''' A single digit cannot produce 99. It comes only from the file-extension check or from
        ''' the catch.
        ''' </summary>
        dbmsEAP = 99
    End Enum

    ''' <summary>
    ''' Get the database type of the Enterprise Architect model.dbmsType value
    ''' </summary>
    ''' <param name="pRepository">EA Repository</param>
    ''' <returns>dbmsType of the model in the supplied repository</returns>
    ''' <remarks>tested with MySQL as the storage type </remarks>

    Public Shared Function databaseType(ByVal pRepository As EA.Repository) As dbmsType
        ' dbmsType is an EnumConstant Defined in this class 
        Dim connectionString As String
        ' This read is outside the Try, so an exception here reaches the caller instead of
        ' defaulting to dbmsEAP.
        connectionString = pRepository.ConnectionString
        Try
            ' Only ".eap" and ".EAP" match. Mixed case such as ".Eap" falls through to the DBType
            ' parse.
            If Microsoft.VisualBasic.Right$(connectionString, 4) = ".eap" Or Microsoft.VisualBasic.Right$(connectionString, 4) = ".EAP" Then
                Return dbmsType.dbmsEAP
            Else
                Dim rst() As String
                ' Only the first character after "DBType=" is used; "DBType=4;" gives
                ' dbmsPostgreSQL. With no "DBType=" there is no rst(1), and the catch applies.
                rst = Microsoft.VisualBasic.Split(connectionString, "DBType=")
                ' expect the DBType to be present - the version reported form the addin parameter passing has included an extra 
                ' value "DBType=9" if res(1) {"DBType=""
                Return CType(CInt(Microsoft.VisualBasic.Left(rst(1), 1)), dbmsType)
            End If
        Catch ex As Exception
            ' Any parse failure, including a non-digit after "DBType=", is reported as dbmsEAP.
            Return dbmsType.dbmsEAP
        End Try
    End Function


    Private Sub New()

    End Sub

End Class
End Namespace
