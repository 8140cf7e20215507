Namespace util

''' -----------------------------------------------------------------------------
''' Project	 : VelriNex
''' Class	 : util.TypeConversions
''' 
''' -----------------------------------------------------------------------------
''' <summary>
''' A collection of general purpose functions to help translate between native
''' The .Net types and the names from ADO and EA Type names.
''' </summary>
''' -----------------------------------------------------------------------------
Friend Class TypeConversions

    ''' <summary>
    ''' A number of different conversions to take from a string to an integer.
    ''' currently only straight forward ones are supported.
    ''' </summary>
    ''' <param name="pVal">string to convert to integer</param>
    ''' <returns>integer value that should be the same as passed string or 0 if invalid.</returns>
    Friend Shared Function convertToInt32(ByVal pVal As String) As Int32
        Try
            ' Nothing also equals "" here, so both return 0 without logging.
            If pVal = "" Then
                Return 0
            End If
            ' Text that is not numeric or is outside the Int32 range throws, is logged and gives
            ' 0, the same value as a real "0".
            Dim returnInt32 As Int32 = Convert.ToInt32(pVal)
            Return returnInt32
        Catch exc As Exception
            PririLia.xeaLogger.reportException("VelriNex Type Conversion convert2Integer exception", exc.ToString)
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' convert a string to a boolean value
    ''' </summary>
    ''' <param name="pString">string to be converted</param>
    ''' <returns>boolean value of conversion</returns>
    Friend Shared Function convertToBoolean(ByVal pString As String) As Boolean
        Dim returnBool As Boolean = False
        Try
            ' Other casings such as "TRUE" fall through to CType. It also accepts numbers, where
            ' "0" gives False and "5" gives True; anything else is logged and gives False.
            If (pString = "True" Or pString = "true") Then
                Return True
            ElseIf (pString = "False" Or pString = "false") Then
                Return False
            Else
                returnBool = CType(pString, Boolean)
            End If
        Catch exc As Exception
            PririLia.xeaLogger.reportException(exc.ToString, "")
        End Try
        Return returnBool
    End Function

    ''' <summary>
    ''' convert a string to an int16 value
    ''' </summary>
    Friend Shared Function convertToInt16(ByVal pString As String) As Int16
        Dim returnInt16 As Int16 = Nothing
        Try
            ' A Nothing string gives 0 without an exception. Text outside -32768 to 32767 throws,
            ' is logged and gives 0.
            returnInt16 = Convert.ToInt16(pString)
        Catch exc As Exception
            PririLia.xeaLogger.reportException(exc.ToString, "")
        End Try
        Return returnInt16
    End Function

    ''' <summary>
    ''' Convert the string to a byte value
    ''' </summary>
    Friend Shared Function convertToByte(ByVal pString As String) As Byte
        Dim returnByte As Byte = Nothing
        Try
            ' Only 0 to 255 convert; "-1" or "256" throws, is logged and gives 0.
            returnByte = Convert.ToByte(pString)
        Catch exc As Exception
            PririLia.xeaLogger.reportException(exc.ToString, "")
        End Try
        Return returnByte
    End Function

    ''' <summary>
    ''' This shared class is not designed to be instantiated.
    ''' </summary>
    Private Sub New()

    End Sub

End Class
End Namespace
