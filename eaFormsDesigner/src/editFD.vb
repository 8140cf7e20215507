' Shows the form-definition dialog modally and on top, disposes it after it closes, then raises a
' shared event with the form definition's width and height; any exception is reported and the
' function returns False.
Imports System.Windows.Forms
Friend Class EditFD

    Friend Shared Event AdviseSizeChangeToFBForm(ByVal width As Integer, ByVal height As Integer)
    Public Shared Function editFD() As Boolean
        Try

            Dim pfFormDefinition As New eaFormsDesigner.FDCDEditing.afrmFormDefinition

            pfFormDefinition.TopMost = True

            pfFormDefinition.ShowDialog()
            pfFormDefinition.Dispose()


            RaiseEvent AdviseSizeChangeToFBForm(eaFormslibrary.EFCP.eaf_FD.width, eaFormslibrary.EFCP.eaf_FD.Height)
            Return True
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString)

        End Try

        Return False
    End Function


End Class
