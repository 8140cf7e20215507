Imports PririLia

Namespace EAUtil
Public Class EAAddInWindow
    ''' <summary>
    ''' Provides ability to hide the AddIn window - problem here is that the add In windo is only partially hidden.  The vetical
    ''' addIn tab still visible
    ''' </summary>
    ''' <returns>True if successful, false otherwise</returns>
    Public Shared Function HideAddInWindow(ByVal pRepository As EA.Repository) As Boolean
        Try
            ' At library version 1008 or lower the call is skipped, yet True is still returned.
            If pRepository.LibraryVersion > 1008 Then
                pRepository.HideAddinWindow()
            End If
            ' True only means no exception was raised, not that the window is actually hidden.
            Return True
        Catch ex As Exception
            xeaLogger.reportException("HideAddInwindow exception", ex.ToString)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Activates the AddIn window for the given AddIn
    ''' </summary>
    ''' <param name="pRepository">EA.Repository</param>
    ''' <param name="pWindowTitle">AddIn Name - the same name supplied as the first parameter during the initialization of the AddIn</param>
    Public Shared Sub ShowAddInWindow(ByVal pRepository As EA.Repository, ByVal pWindowTitle As String)
        Try
            ' At library version 1008 or lower nothing is shown and nothing is logged.
            If pRepository.LibraryVersion > 1008 Then
                pRepository.ShowAddinWindow(pWindowTitle)
            End If
        Catch ex As Exception
            ' Failures are only logged; the caller gets no result to check.
            xeaLogger.reportException("ShowAddInwindow exception", ex.ToString)
        End Try
    End Sub
    Private Sub New()

    End Sub

End Class
End Namespace
