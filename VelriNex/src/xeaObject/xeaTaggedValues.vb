' Shared tagged-value helpers for the forms: filling a combo box with tag names chosen by item
' kind and MDG, and converting field names between the stored "TV."-prefixed form and the
' displayed form. The memo marker and the 255-character limit defined here are what the attribute
' tag code uses to decide when text goes into Notes instead of Value.
Imports PririLia

Namespace xeaObject

Public Class xeaTaggedValues
    Friend Const cContentsStringTaggedValue As String = "Select tagged value from drop down or type a new tagged value here"
    Friend Const ceaForms As String = "eaForms"
    Public Const tv_memo As String = "<memo>"
    Friend Const MaxSizeOfTaggedValue As Integer = 255
    ''' <summary>
    ''' Core items are looked up by pET and MDG items by pMDGStereotype, then the box text is set to
    ''' a prompt string; if the lookup returns Nothing, the For Each throws, the exception is logged
    ''' and the box stays cleared.
    ''' </summary>
    Public Shared Sub populateComboBoxWithTaggedValues(ByRef pComboBox As Windows.Forms.ComboBox, ByVal pRepository As EA.Repository, ByVal pFormType As xeaObjectType, ByVal pET As String, ByVal pMDG As String, ByVal pMDGStereotype As String)
        Try
            pComboBox.Items.Clear()
            If pMDG = "" Or pMDG = "EA Core Elements" Then
                For Each Str As String In getListOfTaggedValuesForEAItem(pFormType, pRepository, pET, "")
                    pComboBox.Items.Add(Str)
                Next
            Else
                For Each Str As String In getListOfTaggedValuesForEAItem(pFormType, pRepository, pMDGStereotype, pMDG)
                    pComboBox.Items.Add(Str)
                Next
            End If
            pComboBox.Text = cContentsStringTaggedValue
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Dispatches on item kind; Method and NotDefined match no case and return Nothing, as does any
    ''' logged exception.
    ''' </summary>
    Public Shared Function getListOfTaggedValuesForEAItem(ByVal pFormType As xeaObjectType, ByVal pRepository As EA.Repository, ByVal pEAItemType As String, ByVal pMDG As String) As ArrayList
        Try
            Select Case pFormType
                Case xeaObjectType.Element
                    Return xeaElementTaggedValues.getListOfTaggedValuesForElement(pRepository, pEAItemType, pMDG)
                Case xeaObjectType.Connector
                    Return xeaConnectorTaggedValues.getListOfTaggedValuesForConnector(pRepository, pEAItemType, pMDG)
                Case xeaObjectType.Attribute
                    Return xeaAttributeTaggedValues.getListOfTaggedValuesForAttribute(pRepository, pEAItemType, pMDG)
            End Select

        Catch ex As Exception
            xeaLogger.reportException("getListOfTaggedValuesForElement MDG exception", ex.ToString())
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' A field name counts as a tagged value only when it starts with "TV."; e.g. "TV.Owner" is one
    ''' and "Owner" is not.
    ''' </summary>
    Public Shared Function isTaggedValue(ByVal pFieldName As String) As Boolean
        Try
            If Left(pFieldName, 3) = "TV." Then
                Return True
            End If
        Catch ex As Exception
            xeaLogger.reportException("VelriNex Tagged Value Functions - isTaggedValue exception", ex.ToString())
        End Try
        Return False
    End Function

    Public Shared Function formatTaggedValueToStore(ByVal pValue As String) As String
        ' This function returns a string, from the value passed, as VelriNex stores tagged values
        Try
            Return "TV." + pValue
        Catch ex As Exception
            xeaLogger.reportException("VelriNex Tagged Value Functions - FormatTaggedValueToStore exception", ex.ToString())
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' Strips the "TV." prefix, e.g. "TV.Owner" becomes "Owner"; a name without the prefix yields
    ''' an empty string, not the input.
    ''' </summary>
    Public Shared Function formatTaggedValueToDisplay(ByVal pValue As String) As String
        Try
            If isTaggedValue(pValue) Then
                Return Right(pValue, Len(pValue) - Len("TV."))
            End If
        Catch ex As Exception
            xeaLogger.reportException("VelriNex Tagged Value Functions -  FormatTaggedValueToDisplay exception", ex.ToString())
        End Try
        Return ""
    End Function

    Private Sub New()
    End Sub

End Class
End Namespace
