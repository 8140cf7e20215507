' Loads a separately supplied forms assembly, frmDLL.dll, from the folder of the running assembly
' and later shows one of its forms for a given item. Initialise must succeed first, because it
' fills the shared assembly and form list that UserProvidedForm reads. UserProvidedForm picks a
' form type matching the item's type and stereotype, builds it with the repository and the item's
' underlying object, and shows it modally. Exceptions are logged, and the functions then return
' False or notset.
Imports VelriNex
Imports System
Imports System.Reflection
Imports System.Windows.Forms
Imports PririLia
Imports eaFormslibrary.support

Friend Class UserProvidedForms
    Private Shared DLLname As String = ""
    Private Shared DLLAvailableForms As List(Of UserProvidedFormType)
    Private Shared DLLAssembly As Assembly
    Private Shared myFormsInstanceClass As Object

    Shared Function Initialise() As Boolean
        Try
            Dim DLLFile As String
            Dim HelpDir As String = HelpHelper.geteaFormsInstalledPath()
            Dim path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)
            ' CodeBase is a URI, and GetDirectoryName leaves it as "file:\C:\AddIns", so the
            ' six-character prefix is cut off to give "C:\AddIns". Under Mono it reads
            ' "file:/opt/AddIns", where only "file:" goes.
            If Left(path, 6) = "file:\" Then path = Right(path, Len(path) - 6)
            If Left(path, 6) = "file:/" Then path = Right(path, Len(path) - 5)
            DLLFile = path & "\" & "frmDLL.dll"
            ' A missing DLL returns False without logging anything, and the shared fields stay
            ' unset.
            If Not FileFunctions.checkFileExist(DLLFile) Then Return False
            DLLAssembly = System.Reflection.Assembly.LoadFrom(DLLFile)
            myFormsInstanceClass = DLLAssembly.CreateInstance("frmDLL.FormsInfo")
            ' The member info is read late-bound, so any object exposing a suitable info list
            ' works here.
            DLLAvailableForms = myFormsInstanceClass.info
            Return True
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function

    Enum UserProvidedFormStatus
        notset
        RequestCompeleted
        LauchEA
    End Enum

    Shared Function UserProvidedForm(ByRef pRepository As EA.Repository, _
                            ByRef pEAItem As xeaObject.I_xeaObject) As UserProvidedFormStatus
        Try
            '
            ' Find the user provided form type that targets the
            ' item's type and stereotype
            Dim targetUserProvidedFormsType As UserProvidedFormType = Nothing
            ' If Initialise did not succeed, this list is Nothing, the loop throws, and the catch
            ' below returns notset.
            For Each elt In DLLAvailableForms
                ' The first entry in list order wins, so a later entry with the same element and
                ' stereotype is never used.
                If pEAItem.EAItemType = elt.TargetElement AndAlso pEAItem.EAStereotype = elt.TargetStereotype Then
                    targetUserProvidedFormsType = elt
                    Exit For
                End If
            Next
            '
            ' If the item does not match then default
            If targetUserProvidedFormsType Is Nothing Then Return UserProvidedFormStatus.notset
            '
            Dim params(1) As Object
            params(0) = pRepository
            params(1) = pEAItem.EAItemObject
            '
            Dim computerModeDialog As Form
            Dim strForm As String
            '
            ' Build the form to present the item in
            strForm = targetUserProvidedFormsType.FormReference
            ' The form type is looked up case-sensitively, and params must match one of its
            ' constructors in count and order (repository, then item object).
            computerModeDialog = DLLAssembly.CreateInstance(strForm, False, _
                                                            BindingFlags.CreateInstance, _
                                                            Nothing, params, Nothing, Nothing)
            computerModeDialog.ShowDialog()
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here.
            computerModeDialog.Dispose()
            Return UserProvidedFormStatus.RequestCompeleted
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Return UserProvidedFormStatus.notset
    End Function
End Class
