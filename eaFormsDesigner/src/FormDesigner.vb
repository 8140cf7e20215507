' Keeps a single designer window that hosts the form manager control. OpenFormDesigner stores the
' repository in the shared eaFormslibrary field, then returns the current window or a new one if
' the old one was disposed. On load the window fills itself with the FormManager. On disposal it
' saves its size and position to the settings. A shared ViewExampleForm event is raised through
' the Friend helper, and CheckViewExampleFormEvent reports whether anything listens.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports eaFormslibrary.FormDefinitions

Public Class FormDesigner
    Private Shared theFormDesigner As FormDesigner = Nothing
    Private Shared _classLocker As Object = New Object

    Public Shared Property WarnBeforeDelete As Boolean
        Get
            Return My.Settings.WarnBeforeDelete
        End Get
        Set(value As Boolean)
            ' Each assignment is saved at once, so it persists even if the window never closes.
            My.Settings.WarnBeforeDelete = value
            My.Settings.Save()
        End Set
    End Property

    Public Shared Event ViewExampleForm(pFD As FormDefinition)

    Public Function CheckViewExampleFormEvent() As Boolean
        ' ViewExampleFormEvent is Nothing until a handler is attached, so False means raising
        ' would reach no one.
        If ViewExampleFormEvent Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ' This gives internal access to the private ViewExampleFormEvent which raises the ViewExampleForm event
    Friend Shared Sub raiseViewExampleElementEvent(pFD As FormDefinition)
        RaiseEvent ViewExampleForm(pFD)
    End Sub

    Public Shared Function OpenFormDesigner(pRep As EA.Repository) As FormDesigner
        Try

            ' The repository is updated on every call, even when an existing window is returned.
            eaFormslibrary.EFCP.eaf_Repository = pRep

            ' A closed window is disposed, so its reference is dropped and the next call builds a
            ' fresh one.
            If theFormDesigner IsNot Nothing AndAlso theFormDesigner.IsDisposed Then
                theFormDesigner = Nothing
            End If
            If theFormDesigner Is Nothing Then
                SyncLock _classLocker
                    ' This second check inside the lock ensures that callers racing past the outer
                    ' check create only one instance.
                    If theFormDesigner Is Nothing Then
                        theFormDesigner = New FormDesigner()
                    End If
                End SyncLock
            End If
            Return theFormDesigner
        Catch ex As Exception
            PririLia.xeaLogger.reportException(ex.ToString, "")
            ' Callers get Nothing on any failure and must check for it.
            Return Nothing
        End Try
    End Function

    Private Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        Me.Width = My.Settings.Width
        Me.Height = My.Settings.Height
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub FormDesigner_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim myFM As FM.FormManager = FM.FormManager.OpenFormManager
        ' If the manager cannot be opened, the window stays empty and the failure is only logged.
        If myFM Is Nothing Then
            PririLia.xeaLogger.write("Failed to open form manager", PririLia.xeaLogger.XEALogLevel.Info, "")
        Else
            myFM.Dock = DockStyle.Fill
            Me.Controls.Add(myFM)
            Me.Height = My.Settings.Height
            Me.Width = My.Settings.Width
            Me.Refresh()
        End If
    End Sub

    Private Sub FormDesigner_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Saving here lets the next constructor restore the last width and height.
        My.Settings.Height = Me.Height
        My.Settings.Width = Me.Width
        My.Settings.FM_x = Me.Location.X
        My.Settings.FM_y = Me.Location.Y
        My.Settings.Save()
    End Sub

End Class
