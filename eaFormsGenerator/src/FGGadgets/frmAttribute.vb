' This form edits one attribute of an EA element, or creates a new attribute on that element when
' none is passed in. The constructor stores the attribute, repository and element and then calls
' PopulateForm. PopulateForm fills the type, stereotype, scope and containment lists from fixed
' entries plus values already used in the repository, then copies an existing attribute's fields
' into the controls. The add/update button writes the controls back to the attribute, creating it
' first if needed, saves it and closes the form. Errors are logged rather than thrown, and
' exitStatus records a failed save.
Imports VelriNex.xeaObject


Namespace FGGadgets
Public Class frmAttribute
    ''' <summary>
    ''' Nothing means the form is creating a new attribute; btAddUpdate_Click then fills it with the
    ''' attribute that AddNew returns.
    ''' </summary>
    Dim myAttribute As EA.Attribute = Nothing
    Dim myElement As EA.Element = Nothing
    Dim myRepository As EA.Repository = Nothing
    ''' <summary>
    ''' Starts True and becomes False only when saving throws, so a caller can read it after the
    ''' form closes.
    ''' </summary>
    Public exitStatus As Boolean = True

    ''' <summary>
    ''' The inner Try logs a PopulateForm failure under its own message, so the form is still built
    ''' with whatever controls were filled before the error.
    ''' </summary>
    Public Sub New(ByRef pAttribute As EA.Attribute, ByRef pRepository As EA.Repository, ByRef pElement As EA.Element, Optional ByVal pTitle As String = "eaForms Edit Attribute")
        Try

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            myAttribute = pAttribute
            myRepository = pRepository
            myElement = pElement
            Me.Text = pTitle
            Try
                PopulateForm()
            Catch ex As Exception
                pririLia.xeaLogger.reportException("New frmAttribute exception1", ex.ToString)

            End Try

        Catch ex As Exception
            pririLia.xeaLogger.reportException("New frmAttribute exception2", ex.ToString)

        End Try
    End Sub


    ''' <summary>
    ''' Each list is loaded in its own Try, so a failed repository query leaves the other lists
    ''' populated. The name box is unlocked first and locked again only for an existing attribute,
    ''' so a name can be typed only when creating one.
    ''' </summary>
    Private Sub PopulateForm()
        Try
            tbName.ReadOnly = False
            Try
                cbType.Items.Clear()
                For Each str As String In CreateAttributeTypesList(myRepository)
                    cbType.Items.Add(str)
                Next
            Catch ex As Exception
                pririLia.xeaLogger.reportException("frmAttribute PopulateForm1 exception", ex.ToString)
            End Try
            Try
                cbStereotype.Items.Clear()
                ' The stereotypes offered are those listed for Class elements, sorted
                ' alphabetically before they are added.
                Dim mystereotypes As ArrayList = xeaElement.getListOfElementStereotypes(myRepository, "Class")
                mystereotypes.Sort()
                For Each str As String In mystereotypes
                    cbStereotype.Items.Add(str)
                Next
            Catch ex As Exception
                pririLia.xeaLogger.reportException("frmAttribute PopulateForm2 exception", ex.ToString)
            End Try

            Try
                cbScope.Items.Clear()
                For Each str As String In CreateAttributeScopeList(myRepository)
                    cbScope.Items.Add(str)
                Next
            Catch ex As Exception
                pririLia.xeaLogger.reportException("frmAttribute PopulateForm3 exception", ex.ToString)
            End Try


            Try
                cbContainment.Items.Clear()
                For Each str As String In CreateContainmentList(myRepository)
                    cbContainment.Items.Add(str)
                Next
            Catch ex As Exception
                pririLia.xeaLogger.reportException("frmAttribute PopulateForm4 exception", ex.ToString)
            End Try


            ' For a new attribute every field stays empty and the button keeps its designer text.
            If Not myAttribute Is Nothing Then
                tbName.Text = myAttribute.Name
                tbName.ReadOnly = True
                btAddUpdate.Text = "Update"

                tbAlias.Text = myAttribute.Alias
                cbType.Text = myAttribute.Type
                tbInitialValue.Text = myAttribute.Default
                cbStereotype.Text = myAttribute.Stereotype

                cbContainment.Text = myAttribute.Containment
                cbScope.Text = myAttribute.Visibility
                cbStatic.Checked = myAttribute.IsStatic
                cbConst.Checked = myAttribute.IsConst

                ' Notes are stored in EA's own text format and converted to RTF for the editor;
                ' the save path applies the reverse conversion with convertRTF2EA.
                RtbEditor.rtb.Rtf = VelriNex.util.TextConversion.convertEA2RTF(myRepository, myAttribute.Notes)
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException("Create new frmAttribute exception ", ex.ToString)
        End Try
    End Sub

    Private Sub btClose_Click(sender As System.Object, e As System.EventArgs) Handles btClose.Click
        Me.Close()
    End Sub

    Private Sub btAddUpdate_Click(sender As System.Object, e As System.EventArgs) Handles btAddUpdate.Click
        Try
            If myAttribute Is Nothing Then
                ' An empty name is replaced with a placeholder so that AddNew always receives a
                ' non-empty name.
                If (tbName.Text = "") Then tbName.Text = "UNAMED CLASS"
                myAttribute = myElement.Attributes.AddNew(tbName.Text, "Attribute")
            End If
            ' This check fails only if AddNew returned Nothing, because an existing attribute is
            ' never cleared.
            If Not myAttribute Is Nothing Then

                myAttribute.Type = cbType.Text
                myAttribute.Default = tbInitialValue.Text
                myAttribute.Stereotype = cbStereotype.Text
                myAttribute.Visibility = cbScope.Text

                myAttribute.Containment = cbContainment.Text
                myAttribute.Alias = tbAlias.Text


                myAttribute.IsStatic = cbStatic.Checked
                myAttribute.IsConst = cbConst.Checked

                myAttribute.Notes = VelriNex.util.TextConversion.convertRTF2EA(myRepository, RtbEditor.rtb.Rtf)

                ' Update commits the changed fields to the repository. Refresh then reloads the
                ' element's attribute collection so that it includes a newly added attribute.
                myAttribute.Update()
                myElement.Attributes.Refresh()

                Me.DialogResult = Windows.Forms.DialogResult.OK
            Else
                pririLia.xeaLogger.write("Attribute not set", CType(0, pririLia.xeaLogger.XEALogLevel), "")
                Me.DialogResult = DialogResult.Cancel
            End If
        Catch ex As Exception
            pririLia.xeaLogger.reportException("Add Update Attribute exception", ex.ToString)
            ' Any exception during the save marks the dialog as cancelled and records the failure
            ' in exitStatus.
            Me.DialogResult = DialogResult.Cancel
            Me.exitStatus = False
        End Try
        ' This runs on every path, so one click always closes the dialog whether the save
        ' succeeded or not.
        Me.Close()
    End Sub

    Private Function CreateAttributeTypesList(ByVal myLocalFormGeneratorRepository As EA.Repository) As ArrayList
        CreateAttributeTypesList = New ArrayList()
        Try
            CreateAttributeTypesList.Clear()
            CreateAttributeTypesList.Add("boolean")
            CreateAttributeTypesList.Add("byte")
            CreateAttributeTypesList.Add("char")
            CreateAttributeTypesList.Add("double")
            CreateAttributeTypesList.Add("float")
            CreateAttributeTypesList.Add("int")
            CreateAttributeTypesList.Add("long")
            CreateAttributeTypesList.Add("short")
            CreateAttributeTypesList.Add("<none>")

            ' SQLQuery returns its result as XML text. Rows are cut out between Row tags, and the
            ' value is then taken from the tag named after the selected column.
            Dim mySQL As String = _
                "select " + _
                "DISTINCT Type " + _
                "FROM t_attribute "
            Dim results As String = myLocalFormGeneratorRepository.SQLQuery(mySQL)
            Dim resultsList As System.Collections.Specialized.StringEnumerator = VelriNex.EAUtil.EADatabaseResults.findTextBetween(results, "<Row>", "</Row>").GetEnumerator()
            While (resultsList.MoveNext)
                Dim type As String = resultsList.Current
                Dim myType As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(type, "<Type>", "</Type>")
                ' ArrayList.Contains compares strings case-sensitively, so "Int" and "int" would
                ' both appear in the list.
                If CreateAttributeTypesList.Contains(myType) = False Then
                    CreateAttributeTypesList.Add(myType)
                End If
            End While
            CreateAttributeTypesList.Sort()
        Catch ex As Exception
            pririLia.xeaLogger.reportException("Exception in attributes type Create List ", ex.ToString)
        End Try
        Return CreateAttributeTypesList
    End Function
    ''' <summary>
    ''' Follows the same pattern as CreateAttributeTypesList, starting from four visibility names
    ''' and merging in the distinct Scope values.
    ''' </summary>
    Private Function CreateAttributeScopeList(ByVal myLocalFormGeneratorRepository As EA.Repository) As ArrayList
        CreateAttributeScopeList = New ArrayList()
        Try
            CreateAttributeScopeList.Clear()
            CreateAttributeScopeList.Add("Private")
            CreateAttributeScopeList.Add("Public")
            CreateAttributeScopeList.Add("Protected")
            CreateAttributeScopeList.Add("Package")

            Dim mySQL As String = _
                "select " + _
                "DISTINCT Scope " + _
                "FROM t_attribute "
            Dim results As String = myLocalFormGeneratorRepository.SQLQuery(mySQL)
            Dim resultsList As System.Collections.Specialized.StringEnumerator = VelriNex.EAUtil.EADatabaseResults.findTextBetween(results, "<Row>", "</Row>").GetEnumerator()
            While (resultsList.MoveNext)
                Dim type As String = resultsList.Current
                Dim myType As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(type, "<Scope>", "</Scope>")
                If CreateAttributeScopeList.Contains(myType) = False Then
                    CreateAttributeScopeList.Add(myType)
                End If
            End While
            CreateAttributeScopeList.Sort()
        Catch ex As Exception
            pririLia.xeaLogger.reportException("Exception in attributes scope Create List ", ex.ToString)
        End Try
        Return CreateAttributeScopeList
    End Function

    ''' <summary>
    ''' Follows the same pattern, starting from three containment kinds and merging in the distinct
    ''' Containment values from t_attribute.
    ''' </summary>
    Private Function CreateContainmentList(ByVal myLocalFormGeneratorRepository As EA.Repository) As ArrayList
        CreateContainmentList = New ArrayList()
        Try
            CreateContainmentList.Clear()
            CreateContainmentList.Add("Not Specified")
            CreateContainmentList.Add("By Reference")
            CreateContainmentList.Add("By Value")

            Dim mySQL As String = _
                "select " + _
                "DISTINCT Containment " + _
                "FROM t_attribute "
            Dim results As String = myLocalFormGeneratorRepository.SQLQuery(mySQL)
            Dim resultsList As System.Collections.Specialized.StringEnumerator = VelriNex.EAUtil.EADatabaseResults.findTextBetween(results, "<Row>", "</Row>").GetEnumerator()
            While (resultsList.MoveNext)
                Dim type As String = resultsList.Current
                Dim myType As String = VelriNex.EAUtil.EADatabaseResults.findFirstTextBetween(type, "<Containment>", "</Containment>")
                If CreateContainmentList.Contains(myType) = False Then
                    CreateContainmentList.Add(myType)
                End If
            End While
            CreateContainmentList.Sort()
        Catch ex As Exception
            pririLia.xeaLogger.reportException("Exception in attributes Containment Create List ", ex.ToString)
        End Try
        Return CreateContainmentList
    End Function

    Private Sub btTaggedValues_Click(sender As System.Object, e As System.EventArgs) Handles btTaggedValues.Click
        Try

        Catch ex As Exception
            pririLia.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
End Class
End Namespace
