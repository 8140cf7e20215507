Imports System.IO
Imports PririLia

Namespace support

    Public Class FileFunctions

        ''' <summary>True when the file exists; False for a blank or bad name.</summary>
        Public Shared Function checkFileExist(ByVal pFileName As String) As Boolean
            Try
                Return Not String.IsNullOrEmpty(pFileName) AndAlso File.Exists(pFileName)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>The folder eaForms is installed in: the folder of this library.</summary>
        Public Shared Function geteaFormsInstalledPath() As String
            Try
                Dim myFolder As String = Path.GetDirectoryName(GetType(FileFunctions).Assembly.Location)
                If myFolder IsNot Nothing Then Return myFolder
            Catch ex As Exception
                xeaLogger.reportException("Installed path exception", ex.ToString)
            End Try
            Return ""
        End Function

    End Class

    Public Class HelpHelper

        ''' <summary>Opens the help file of the installation at the topic.</summary>
        Public Shared Sub helpFor(ByVal pParent As Control, ByVal pHelpFile As String, ByVal pTopicID As Integer)
            Try
                Dim myHelpFile As String = Path.Combine(geteaFormsInstalledPath(), pHelpFile)
                If Not FileFunctions.checkFileExist(myHelpFile) Then
                    xeaLogger.write("Help file not found: " & myHelpFile)
                    Exit Sub
                End If
                Help.ShowHelp(pParent, myHelpFile, HelpNavigator.TopicId, pTopicID.ToString)
            Catch ex As Exception
                xeaLogger.reportException("Help exception", ex.ToString)
            End Try
        End Sub

        ''' <summary>The same as FileFunctions.geteaFormsInstalledPath.</summary>
        Public Shared Function geteaFormsInstalledPath() As String
            Return FileFunctions.geteaFormsInstalledPath()
        End Function

    End Class

End Namespace
