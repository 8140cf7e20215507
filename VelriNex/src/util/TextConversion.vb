' Converts raw input values into the type an EA field expects, and moves text between EA's stored
' field format and RTF or plain text through the repository's GetFieldFromFormat and
' GetFormatFromField. convertToCorrectFormatForEA picks a conversion by its EATypes target. Each
' branch catches its own conversion failure and yields Nothing, while an outer handler logs
' anything else. Within that method, only the string branch with NotesFlag set calls the
' repository.
Imports EA

Namespace util

''' -----------------------------------------------------------------------------
''' Project	 : VelriNex
''' Class	 : util.TextConversion
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' A module that can work out what type needs to be assigned in the EA API.
''' </summary>
''' -----------------------------------------------------------------------------
Public Class TextConversion

    ''' <summary>
    ''' Values 1 to 5 each select a branch in convertToCorrectFormatForEA; any other value reaches
    ''' Case Else and gives Nothing.
    ''' </summary>
    Public Enum EATypes
        EAString = 1
        EADate = 2
        EALong = 3
        EABoolean = 4
        EAShort = 5
    End Enum


    ''' <summary>
    ''' convert an object from raw input format to what should be inserted
    ''' int an EA dictated value of a type
    ''' </summary>
    ''' <param name="pRepository"></param>
    ''' <param name="pObject"></param>
    ''' <param name="TypeOfEATarget"></param>
    ''' <returns></returns>
    Public Shared Function convertToCorrectFormatForEA(ByVal pRepository As EA.Repository, ByVal pObject As Object, ByVal TypeOfEATarget As TextConversion.EATypes, ByVal NotesFlag As Boolean) As Object
        Dim returnObject As Object = Nothing
        Try
            Dim success As Boolean = False
            Dim tempStringRead As Object = Nothing

            Select Case TypeOfEATarget
                Case TextConversion.EATypes.EAString
                    Dim ByteArray As String = ""
                    Try
                        ' A non-string input such as the Integer 5 becomes "5", while Nothing
                        ' stays Nothing and so has length 0, which skips the RTF step below.
                        ByteArray = CType(pObject, String)
                        returnObject = ByteArray
                        success = True
                        Dim stringLength As Integer = Len(ByteArray)
                        ' Notes text is read as RTF and turned into EA's field format. If the
                        ' repository call throws, stringConversion is still "", so an empty string
                        ' is returned rather than the raw input.
                        If NotesFlag And stringLength > 0 Then
                            Dim stringConversion As String = ""
                            Try
                                stringConversion = pRepository.GetFieldFromFormat("RTF", ByteArray)
                            Catch ex As Exception
                                PririLia.xeaLogger.reportException("String conversion exception ", ex.ToString)
                            End Try
                            returnObject = stringConversion
                        Else
                            returnObject = returnObject
                        End If
                    Catch ex As Exception
                        ' Only a failed CType reaches here, so returnObject is still Nothing when
                        ' it is joined into the message.
                        PririLia.xeaLogger.reportException("String conversion failed import - string :  " & returnObject, ex.ToString)
                        returnObject = Nothing
                    End Try
                Case TextConversion.EATypes.EALong
                    Dim LongValue As Long = 0
                    Try
                        ' A numeric string such as "12" gives 12, Nothing gives 0, and a
                        ' fractional 2.5 rounds to even, giving 2; text that is not numeric throws
                        ' and gives Nothing.
                        returnObject = CType(pObject, Long)
                        success = True
                        If returnObject Is Nothing Then
                            returnObject = LongValue
                        End If
                    Catch ex As Exception
                        returnObject = Nothing
                    End Try
                Case TextConversion.EATypes.EADate
                    Try
                        ' A failed conversion yields Nothing rather than a default date, so
                        ' callers must handle a missing value.
                        returnObject = CType(pObject, DateTime)
                        success = True
                    Catch ex As Exception
                        returnObject = Nothing
                    End Try
                Case TextConversion.EATypes.EABoolean
                    Try
                        ' Besides "True" and "False", a numeric string converts too, so "0" gives
                        ' False and "1" gives True.
                        returnObject = CType(pObject, Boolean)
                        success = True
                    Catch ex As Exception
                        returnObject = Nothing
                    End Try
                Case TextConversion.EATypes.EAShort
                    Try
                        ' The short target is held as a Short, so only values in the Short
                        ' range convert; anything else gives Nothing.
                        returnObject = CType(pObject, Short)
                        success = True
                    Catch ex As Exception
                        returnObject = Nothing
                    End Try
                Case Else
                    success = False
            End Select
            ' Because this returns inside the Try, the final Return is reached only after the
            ' outer Catch has run.
            Return returnObject

        Catch ex As Exception
            PririLia.xeaLogger.reportException("ConvertItemToCorrectFormat - Exception in ImportItem = " & ex.ToString, "")
            returnObject = Nothing
        End Try
        Return returnObject
    End Function

    ''' <summary>
    ''' These four wrappers pass "RTF" or "TXT" as the format name and, unlike the Notes branch
    ''' above, let any repository exception reach the caller.
    ''' </summary>
    Public Shared Function convertRTF2EA(ByVal pRepository As EA.Repository, ByVal pRTFString As String) As String
        Return pRepository.GetFieldFromFormat("RTF", pRTFString)
    End Function

    Public Shared Function convertEA2RTF(ByVal pRepository As EA.Repository, ByVal pEAString As String) As String
        Return pRepository.GetFormatFromField("RTF", pEAString)
    End Function

    Public Shared Function convertTX2EA(ByVal pRepository As EA.Repository, ByVal pTXTString As String) As String
        Return pRepository.GetFieldFromFormat("TXT", pTXTString)
    End Function

    Public Shared Function convertEA2TXT(ByVal pRepository As EA.Repository, ByVal pEAString As String) As String
        Return pRepository.GetFormatFromField("TXT", pEAString)
    End Function

    ''' <summary>
    ''' The private constructor stops instances, so every member is used through the class name.
    ''' </summary>
    Private Sub New()

    End Sub

End Class
End Namespace
