Imports PririLia
Imports PririLia.xeaLogger
Imports System.Collections.Specialized
Imports EA


Namespace FGGadgets
Public Class frmMethod
#Region "Class instance variables"

    ''' <summary>
    ''' Nothing until a method is passed in or created on save.
    ''' </summary>
    Dim myOperation As EA.Method = Nothing
    Dim myElement As EA.Element = Nothing
    Dim myRepository As EA.Repository = Nothing
    ''' <summary>
    ''' Stays True unless saving throws an exception.
    ''' </summary>
    Public exitStatus As Boolean = True

#End Region


#Region "constructor"
    ''' <summary>
    ''' if the form is called to create a new operation the Operation should be empty and the element will contain the container
    ''' </summary>
    ''' <param name="pOperation">The existing operation to edit - if empty then a new operation is created</param>
    ''' <param name="myLocalFormGeneratorRepository">The Repository in which to create the method</param>
    ''' <param name="pElement">The container for the operation to add the operation to</param>
    ''' <param name="pTitle">The title of the form for improved UI user experience</param>
    Public Sub New(ByRef pOperation As EA.Method, _
                   ByRef myLocalFormGeneratorRepository As EA.Repository, _
                   ByRef pElement As EA.Element, _
                   Optional pTitle As String = "eaForms edit operation")

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Try


            ' The fields must be set before PopulateForm, which reads all three.
            myOperation = pOperation
            myElement = pElement
            myRepository = myLocalFormGeneratorRepository
            Me.Text = pTitle
            Try
                PopulateForm()
            Catch ex As Exception
                xeaLogger.reportException("frmOperation New Operation exception 1", ex.ToString)
            End Try

        Catch ex As Exception
            xeaLogger.reportException("frmOperation New Operation exception 2", ex.ToString)
        End Try
    End Sub
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Populate the form based on the Element
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PopulateForm()
        Try
            ' The name stays editable unless an existing method is loaded below.
            tbName.ReadOnly = False
            'Set up enumeration types
            Try
                cbReturnType.Items.Clear()
                ' If the query fails, the helper logs it and returns the items it has gathered so
                ' far, so this loop still runs.
                For Each listItem As String In CreateOperationTypesList(myRepository)
                    cbReturnType.Items.Add(listItem)
                Next
            Catch ex As Exception
                xeaLogger.reportException("frmOperation PopulateForm1 exception", ex.ToString)
            End Try

            ' Add the Stereotype list and scope list to the dropdowns
            Try
                cbStereotype.Items.Clear()
                Dim stList As ArrayList = VelriNex.xeaObject.xeaElement.getListOfElementStereotypes(myRepository, "Class")
                stList.Sort()
                For Each listItem As String In stList
                    cbStereotype.Items.Add(listItem)
                Next
            Catch ex As Exception
                xeaLogger.reportException("frmOperation PopulateForm2 exception", ex.ToString)
            End Try
            Try
                cbScope.Items.Clear()
                For Each listItem As String In CreateOperationScopeList(myRepository)
                    cbScope.Items.Add(listItem)
                Next
            Catch ex As Exception
                xeaLogger.reportException("frmOperation PopulateForm3 exception", ex.ToString)
            End Try

            ' A method passed in means edit mode; with Nothing the fields stay empty for a new
            ' method.
            If Not myOperation Is Nothing Then
                tbName.Text = myOperation.Name
                ' The name is only set through AddNew when a method is created, and the save path
                ' never writes Name, so editing it here would be lost.
                tbName.ReadOnly = True
                btAddUpdate.Text = "Update"
                tbAlias.Text = myOperation.Alias
                cbReturnType.Text = myOperation.ReturnType
                cbStereotype.Text = myOperation.Stereotype
                cbScope.Text = myOperation.Visibility
                ' Notes are stored in the repository format and converted to RTF for the editor;
                ' the save path converts them back.
                RtbEditor.rtb.Rtf = VelriNex.util.TextConversion.convertEA2RTF(myRepository, myOperation.Notes)

                Dim parameterString As String = ""
                ' Parameters are listed as name:type and cannot be edited in this form.
                If myOperation.Parameters.Count > 0 Then
                    For Each myPPaT As EA.Parameter In myOperation.Parameters
                        parameterString = parameterString & myPPaT.Name & ":" & myPPaT.Type & ", "
                    Next
                    ' Drops the trailing ", " left by the loop, e.g. "a:int, b:string, " becomes
                    ' "a:int, b:string".
                    If Len(parameterString) > 0 Then parameterString = Mid(parameterString, 1, Len(parameterString) - 2)
                End If
                rtbParameters.Text = parameterString
            End If
        Catch ex As Exception
            xeaLogger.reportException("Create new frmMethod exception ", ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' if the operation is nothing then create a new operatoin otherwise update it with the latest
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btAddUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAddUpdate.Click
        Try
            ' Handle the addition of a new Operation if the form is called to create a new Operation
            If myOperation Is Nothing Then
                If tbName.Text = "" Then tbName.Text = "UNAMED CLASS"
                ' AddNew gets the name from the text box, so an empty name is replaced with a
                ' placeholder first.
                myOperation = myElement.Methods.AddNew(tbName.Text, "Method")
            End If

            ' if the operation isn't nothing at this point then update the contents
            If Not myOperation Is Nothing Then
                myOperation.ReturnType = cbReturnType.Text
                myOperation.Stereotype = cbStereotype.Text
                myOperation.Visibility = cbScope.Text
                myOperation.Alias = tbAlias.Text
                ' Notes are shown as RTF in the editor, so they are converted back to the
                ' repository format before saving.
                myOperation.Notes = VelriNex.util.TextConversion.convertRTF2EA(myRepository, RtbEditor.rtb.Rtf)

                myOperation.Update()
                ' Refresh after Update so the element's Methods collection includes a newly added
                ' method.
                myElement.Methods.Refresh()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                xeaLogger.write("Operation not set")
            End If
        Catch ex As Exception

            reportException(ex.ToString)
            ' Callers read exitStatus to see that the save failed; DialogResult stays unset on
            ' this path.
            exitStatus = False
        End Try
        ' Runs after success and failure alike, so the dialog always closes once Save is pressed.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Close the window without doing anything
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

#End Region


#Region "List helpers"

    'Create a sorted list of operation return types from the database
    Private Function CreateOperationTypesList(ByVal myLocalFormGeneratorRepository As EA.Repository) As ArrayList
        Dim myQueryResults, SelectorSQL As String
        Dim returnList As New ArrayList

        Try
            returnList.Clear()
            SelectorSQL = "select DISTINCT Type FROM t_operation "
            myQueryResults = myLocalFormGeneratorRepository.SQLQuery(SelectorSQL)

            ' Standard types are added first so Contains skips database values that duplicate
            ' them.
            returnList.Add("boolean")
            returnList.Add("byte")
            returnList.Add("char")
            returnList.Add("double")
            returnList.Add("float")
            returnList.Add("int")
            returnList.Add("long")
            returnList.Add("short")
            returnList.Add("<none>")

            ' use the string enumerator to extract the XML information and put it in a list 
            Dim localStringEnumerator As StringEnumerator
            localStringEnumerator = VelriNex.EAUtil.EADatabaseResults.findTextBetween(myQueryResults, "<Row>", "</Row>").GetEnumerator
            Do While localStringEnumerator.MoveNext
                Dim res As String = localStringEnumerator.Current
                Dim tmp As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(res, "<Type>", "</Type>")
                If Not returnList.Contains(tmp) Then returnList.Add(tmp)
            Loop
            ' Sorting runs after the query values are merged, so standard and used types are mixed
            ' in one order.
            returnList.Sort()
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Exception in operation type Create List ", ex.ToString)

        End Try
        Return returnList
    End Function

    'Create a sorted list of operation scopes which are standard in EA and from the database
    Private Function CreateOperationScopeList(ByVal myLocalFormGeneratorRepository As EA.Repository) As ArrayList
        Dim myQueryResults, SelectorSQL As String
        Dim returnList As New ArrayList

        Try
            returnList.Clear()
            SelectorSQL = "select DISTINCT Scope FROM t_operation "
            myQueryResults = myLocalFormGeneratorRepository.SQLQuery(SelectorSQL)

            ' Standard scopes are added first so the query values only add scopes not already
            ' listed.
            returnList.Add("Public")
            returnList.Add("Protected")
            returnList.Add("Private")
            returnList.Add("Package")

            ' use the string enumerator to extract the XML information and put it in a list 
            Dim localStringEnumerator As StringEnumerator
            localStringEnumerator = VelriNex.EAUtil.EADatabaseResults.findTextBetween(myQueryResults, "<Row>", "</Row>").GetEnumerator
            Do While localStringEnumerator.MoveNext
                Dim res As String = localStringEnumerator.Current
                Dim tmp As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(res, "<Scope>", "</Scope>")
                If Not returnList.Contains(tmp) Then returnList.Add(tmp)
            Loop
            returnList.Sort()
        Catch ex As Exception
            PririLia.xeaLogger.reportException("Exception in operation scope Create List ", ex.ToString)

        End Try
        Return returnList
    End Function
#End Region

End Class
End Namespace
