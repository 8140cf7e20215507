Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization
Imports PririLia
Imports VelriNex.xeaObject
Imports eaFormslibrary.ControlProperties
Imports eaFormslibrary.FormDefinitions

Namespace FormStore

    ''' <summary>
    ''' A store of form definitions: the run time store EFCP.RTFS that the generator picks forms
    ''' from, or the designer's library EFCP.FBFS. A store is loaded from and saved to one XML
    ''' file holding the default scripts and the definitions with their controls.
    ''' </summary>
    Public Class FS_FormStore

        Private Const cFileFilter As String = "Form definitions (*.xml)|*.xml|All files (*.*)|*.*"

        Private _Mode As eaFormsOperatingModes.Modes
        Private _nextSessionID As Integer = 0

        ''' <summary>All definitions of the store, in display order.</summary>
        Public ReadOnly Property FDs As New List(Of FormDefinition)
        Public Property DefaultVBScript As String = ""
        Public Property DefaultJScript As String = ""

        ''' <summary>Designer for the designer's library, RunTime or Design for the run time store.</summary>
        Public Sub New(pMode As eaFormsOperatingModes.Modes)
            _Mode = pMode
        End Sub

        Public Sub clear()
            FDs.Clear()
            _nextSessionID = 0
        End Sub

        ''' <summary>Adds a definition and gives it the next session ID.</summary>
        Public Sub AddNewFD(pFD As FormDefinition)
            _nextSessionID += 1
            pFD.sessionID = _nextSessionID
            pFD.setSaved(False)
            FDs.Add(pFD)
        End Sub

        Public Sub DeleteFD(pFD As FormDefinition)
            FDs.Remove(pFD)
        End Sub

        ''' <summary>
        ''' Makes pFD active as the last active form for its kind, EA type, MDG type and
        ''' stereotypes: any other active definition for the same items is made inactive.
        ''' </summary>
        Public Sub setFDActive(pFD As FormDefinition)
            For Each fd As FormDefinition In FDs
                If fd IsNot pFD AndAlso fd.isActive AndAlso sameTarget(fd, pFD) Then fd.isActive = False
            Next
            pFD.isActive = True
        End Sub

        Private Shared Function sameTarget(pA As FormDefinition, pB As FormDefinition) As Boolean
            If pA.EAFormType <> pB.EAFormType Then Return False
            If isCore(pA) <> isCore(pB) Then Return False
            If Not isCore(pA) Then Return pA.MDG = pB.MDG AndAlso pA.MDGStereotype = pB.MDGStereotype
            If Not String.Equals(pA.FormEAItemType, pB.FormEAItemType, StringComparison.OrdinalIgnoreCase) Then Return False
            Dim myA As List(Of String) = pA.Stereotypes.Cast(Of String).OrderBy(Function(s) s).ToList
            Dim myB As List(Of String) = pB.Stereotypes.Cast(Of String).OrderBy(Function(s) s).ToList
            Return myA.SequenceEqual(myB)
        End Function

        Private Shared Function isCore(pFD As FormDefinition) As Boolean
            Return pFD.MDG = "" OrElse pFD.MDG = "EA Core Elements"
        End Function

        Public Function getFDusingSessionID(pID As Integer) As FormDefinition
            Return FDs.FirstOrDefault(Function(fd) fd.sessionID = pID)
        End Function

#Region "Form selection"

        ''' <summary>
        ''' The active definition for the item: of its kind (element or connector), and for a core
        ''' form of its EA type with its stereotype listed (or no stereotypes listed, meaning all),
        ''' or for an MDG form with the item's stereotype as MDG stereotype. An MDG form beats a
        ''' core form with the stereotype listed, which beats one for all stereotypes. Nothing when
        ''' none fits.
        ''' </summary>
        Public Function getUserFormDefinition(pEAItem As I_xeaObject) As FormDefinition
            Try
                If pEAItem Is Nothing OrElse pEAItem.EAItemObject Is Nothing Then Return Nothing
                Dim myItem As Object = pEAItem.EAItemObject
                Dim myStereotypes As List(Of String) = itemStereotypes(myItem)
                Dim myMetaType As String = ""
                Try
                    myMetaType = myItem.MetaType
                Catch
                End Try
                Return bestFD(pEAItem.xeaType, "", CStr(myItem.Type), myStereotypes, myMetaType, True, Nothing, myItem)
            Catch ex As Exception
                xeaLogger.reportException("getUserFormDefinition exception", ex.ToString)
            End Try
            Return Nothing
        End Function

        ''' <summary>True when a user definition exists for the element.</summary>
        Public Function CheckForFD(pElement As EA.Element) As Boolean
            Return pElement IsNot Nothing AndAlso getUserFormDefinition(New xeaElement(pElement)) IsNot Nothing
        End Function

        ''' <summary>True when an active definition exists for the kind, MDG, EA type and stereotype.</summary>
        Public Function formAvailable(pType As xeaObjectType, pMDG As String, pEAItemType As String, pStereotype As String) As Boolean
            Return bestFD(pType, If(pMDG, ""), pEAItemType, stereotypeList(pStereotype), "", True) IsNot Nothing
        End Function

        ''' <summary>
        ''' The definition named pName; of those, preferably one that fits the EA type and
        ''' stereotype. Nothing when no definition has the name.
        ''' </summary>
        Public Function getFDUsingName(pName As String, pEAType As String, pStereotype As String) As FormDefinition
            Dim myNamed As List(Of FormDefinition) = FDs.Where(Function(fd) fd.Name = pName).ToList
            If myNamed.Count = 0 Then Return Nothing
            Dim myFit As FormDefinition = bestFD(Nothing, "", pEAType, stereotypeList(pStereotype), "", False, myNamed)
            Return If(myFit, myNamed(0))
        End Function

        Private Shared Function stereotypeList(pStereotypes As String) As List(Of String)
            Return If(pStereotypes, "").Split(","c).Select(Function(s) s.Trim).Where(Function(s) s <> "").ToList
        End Function

        Private Shared Function itemStereotypes(pItem As Object) As List(Of String)
            Dim myList As List(Of String) = stereotypeList(CStr(pItem.Stereotype))
            Try
                For Each s As String In stereotypeList(CStr(pItem.StereotypeEx))
                    If Not myList.Contains(s) Then myList.Add(s)
                Next
            Catch
                ' not every EA item has StereotypeEx
            End Try
            Return myList
        End Function

        ''' <summary>
        ''' The best fitting definition of pFDs (all of the store when Nothing); only active ones
        ''' when pActiveOnly. pKind Nothing matches any kind, pMDG "" any MDG. With the item
        ''' (pItem), a definition with an ancestor stereotype fits only items that have an owning
        ''' element or package of that stereotype, and then beats the others.
        ''' </summary>
        Private Function bestFD(pKind As xeaObjectType?, pMDG As String, pEAType As String, pStereotypes As List(Of String),
                                pMetaType As String, pActiveOnly As Boolean, Optional pFDs As List(Of FormDefinition) = Nothing,
                                Optional pItem As Object = Nothing) As FormDefinition
            Dim myBest As FormDefinition = Nothing
            Dim myBestScore As Integer = 0
            For Each fd As FormDefinition In If(pFDs, FDs)
                If pActiveOnly AndAlso Not fd.isActive Then Continue For
                If pKind.HasValue AndAlso CInt(fd.EAFormType) <> CInt(pKind.Value) Then Continue For
                If pMDG <> "" AndAlso pMDG <> fd.MDG AndAlso Not (isCore(fd) AndAlso pMDG = "EA Core Elements") Then Continue For
                Dim myScore As Integer = 0
                If isCore(fd) Then
                    If Not String.Equals(fd.FormEAItemType, pEAType, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim myFDStereotypes As List(Of String) = fd.Stereotypes.Cast(Of Object).Select(Function(s) CStr(s).Trim).ToList
                    If pStereotypes.Any(Function(s) myFDStereotypes.Contains(s)) OrElse
                        (fd.useMetaTypes AndAlso pMetaType <> "" AndAlso myFDStereotypes.Contains(pMetaType)) Then
                        myScore = 2
                    ElseIf myFDStereotypes.Count = 0 OrElse myFDStereotypes.Contains("<All>") Then
                        myScore = 1
                    End If
                ElseIf fd.MDGStereotype <> "" AndAlso (pStereotypes.Contains(fd.MDGStereotype) OrElse
                                                      pStereotypes.Contains(fd.MDG & "::" & fd.MDGStereotype) OrElse
                                                      (fd.useMetaTypes AndAlso pMetaType = fd.MDGStereotype)) Then
                    myScore = 3
                End If
                If myScore > 0 AndAlso pItem IsNot Nothing AndAlso fd.AncestorStereoType <> "" Then
                    If Not hasAncestor(pItem, fd.AncestorStereoType) Then Continue For
                    myScore += 3
                End If
                If myScore > myBestScore Then
                    myBest = fd
                    myBestScore = myScore
                End If
            Next
            Return myBest
        End Function

        ''' <summary>True when an owning element or package of the element has the stereotype.</summary>
        Private Shared Function hasAncestor(pElement As Object, pStereotype As String) As Boolean
            Try
                Dim myParentID As Integer = pElement.ParentID
                Do While myParentID > 0
                    Dim myParent As EA.Element = EFCP.eaf_Repository.GetElementByID(myParentID)
                    If stereotypeList(myParent.Stereotype).Contains(pStereotype) Then Return True
                    myParentID = myParent.ParentID
                Loop
                Dim myPackageID As Integer = pElement.PackageID
                Do While myPackageID > 0
                    Dim myPackage As EA.Package = EFCP.eaf_Repository.GetPackageByID(myPackageID)
                    If stereotypeList(myPackage.StereotypeEx).Contains(pStereotype) Then Return True
                    myPackageID = myPackage.ParentID
                Loop
            Catch ex As Exception
                xeaLogger.reportException("Ancestor stereotype check exception", ex.ToString)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' A built-in form for any element or connector: name, stereotype and notes, with Save and
        ''' Cancel. Nothing for other kinds of item.
        ''' </summary>
        Public Function getGenericFormDefinition(pType As xeaObjectType) As FormDefinition
            Dim myPrefix As String
            Select Case pType
                Case xeaObjectType.Element
                    myPrefix = "element"
                Case xeaObjectType.Connector
                    myPrefix = "connector"
                Case Else
                    Return Nothing
            End Select
            Dim myFD As New FormDefinition
            myFD.Name = "Generic " & myPrefix & " form"
            myFD.width = 400
            myFD.Height = 300
            myFD.createBasicForm(pType)
            Dim myFields As New List(Of I_ControlProperties)
            Dim myY As Integer = 10
            For Each myField As String In {"Name", "Stereotype", "Notes"}
                Dim myLabel As New LabelProperties With {.name = "lb" & myField, .DisplayText = myField, .x = 10, .y = myY, .width = 80}
                Dim myText As New TextBoxProperties With {.name = "tb" & myField, .Datasource = myPrefix & "." & myField, .x = 100, .y = myY,
                                                          .width = 280, .height = If(myField = "Notes", 150, 20), .anchor = "Top, Left, Right"}
                myFields.AddRange({myLabel, myText})
                myY += myText.height + 10
            Next
            ' The fields come before the Save and Cancel buttons, in IDs and tab order too.
            myFD.Controls.InsertRange(0, myFields)
            For i As Integer = 0 To myFD.Controls.Count - 1
                myFD.Controls(i).ControlID = i + 1
                myFD.Controls(i).taborder = i + 1
            Next
            Return myFD
        End Function

#End Region

#Region "Files"

        ''' <summary>
        ''' Loads definitions from a file: pFileName, or the file picked in a dialog titled pTitle
        ''' when pPrompt; a blank name without prompt means the default run time file. pReplace
        ''' clears the store first, otherwise the definitions are added. Returns the file used, and
        ''' sets EFCP.AccessDesignerFilename (Designer mode) or EFCP.AccessRTFilename to it; on
        ''' failure or cancel that is "" and pFileName is returned.
        ''' </summary>
        Public Function LoadFDs(pFileName As String, pPrompt As Boolean, pTitle As String, pReplace As Boolean) As String
            Dim myFile As String = If(pFileName, "")
            Try
                If pPrompt Then
                    Using ofd As New OpenFileDialog
                        ofd.Title = pTitle
                        ofd.Filter = cFileFilter
                        ofd.CheckFileExists = True
                        setDialogStart(ofd, myFile)
                        If ofd.ShowDialog() <> DialogResult.OK Then
                            setAccessFilename("")
                            Return pFileName
                        End If
                        myFile = ofd.FileName
                    End Using
                ElseIf myFile = "" Then
                    myFile = defaultFilename()
                End If

                Dim myStore As FormStoreFile
                Using myStream As New FileStream(myFile, FileMode.Open, FileAccess.Read)
                    myStore = CType(New XmlSerializer(GetType(FormStoreFile)).Deserialize(myStream), FormStoreFile)
                End Using
                If pReplace Then clear()
                DefaultVBScript = myStore.DefaultVBScript
                DefaultJScript = myStore.DefaultJScript
                For Each fd As FormDefinition In myStore.FDs
                    AddNewFD(fd)
                    fd.setSaved(True)
                Next
                setAccessFilename(myFile)
                Return myFile
            Catch ex As Exception
                xeaLogger.reportException("Failed to load form definitions from " & myFile, ex.ToString)
            End Try
            setAccessFilename("")
            Return pFileName
        End Function

        ''' <summary>
        ''' Saves to pFileName, or to the file picked in a dialog titled pTitle when pPrompt or the
        ''' name is blank. pDesignerSet: all definitions, as the designer's library; otherwise only
        ''' the active ones, as the run time file. Returns the file used and sets
        ''' EFCP.AccessDesignerFilename or EFCP.AccessRTFilename to it; on failure or cancel that is
        ''' "" and pFileName is returned.
        ''' </summary>
        Public Function SaveFormStore(pFileName As String, pTitle As String, pDesignerSet As Boolean, pPrompt As Boolean) As String
            Dim myFile As String = If(pFileName, "")
            Try
                If pPrompt OrElse myFile = "" Then
                    Using sfd As New SaveFileDialog
                        sfd.Title = pTitle
                        sfd.Filter = cFileFilter
                        sfd.DefaultExt = "xml"
                        setDialogStart(sfd, If(myFile = "" AndAlso Not pDesignerSet, defaultFilename(False), myFile))
                        If sfd.ShowDialog() <> DialogResult.OK Then
                            setAccessFilename("", pDesignerSet)
                            Return pFileName
                        End If
                        myFile = sfd.FileName
                    End Using
                End If

                Dim myStore As New FormStoreFile
                myStore.DefaultVBScript = DefaultVBScript
                myStore.DefaultJScript = DefaultJScript
                myStore.FDs = If(pDesignerSet, FDs.ToList, FDs.Where(Function(fd) fd.isActive).Select(AddressOf runTimeCopy).ToList)
                Dim myFolder As String = Path.GetDirectoryName(Path.GetFullPath(myFile))
                If Not Directory.Exists(myFolder) Then Directory.CreateDirectory(myFolder)
                Using myWriter As Xml.XmlWriter = Xml.XmlWriter.Create(myFile, FS_Format.WriterSettings)
                    Dim mySerializer As New XmlSerializer(GetType(FormStoreFile))
                    mySerializer.Serialize(myWriter, myStore)
                End Using
                If pDesignerSet Then FDs.ForEach(Sub(fd) fd.setSaved(True))
                setAccessFilename(myFile, pDesignerSet)
                Return myFile
            Catch ex As Exception
                xeaLogger.reportException("Failed to save form definitions to " & myFile, ex.ToString)
            End Try
            setAccessFilename("", pDesignerSet)
            Return pFileName
        End Function

        ''' <summary>
        ''' The definition as the run time file holds it: when it includes the default script, the
        ''' store's default script of each script's language goes before the script's own code.
        ''' </summary>
        Private Function runTimeCopy(pFD As FormDefinition) As FormDefinition
            If Not pFD.IncludeDefaultScript Then Return pFD
            Dim myFD As New FormDefinition(pFD)
            myFD.PreLoadScript = withDefaultScript(myFD.PreLoadScript)
            For Each myButton As ButtonProperties In myFD.Controls.OfType(Of ButtonProperties)
                myButton.Script = withDefaultScript(myButton.Script)
            Next
            Return myFD
        End Function

        Private Function withDefaultScript(pScript As String) As String
            If String.IsNullOrEmpty(pScript) Then Return pScript
            If pScript.StartsWith("JScript") Then
                If String.IsNullOrEmpty(DefaultJScript) Then Return pScript
                Return "JScript" & vbCrLf & DefaultJScript & vbCrLf & pScript.Substring(7)
            End If
            If String.IsNullOrEmpty(DefaultVBScript) Then Return pScript
            Return "VBScript" & vbCrLf & DefaultVBScript & vbCrLf & If(pScript.StartsWith("VBScript"), pScript.Substring(8), pScript)
        End Function

        Private Sub setDialogStart(pDialog As FileDialog, pFile As String)
            If pFile = "" Then Exit Sub
            pDialog.FileName = Path.GetFileName(pFile)
            Dim myFolder As String = Path.GetDirectoryName(pFile)
            If myFolder <> "" AndAlso Directory.Exists(myFolder) Then pDialog.InitialDirectory = myFolder
        End Sub

        ''' <summary>The store's file is the designer's library in Designer mode, else the run time file.</summary>
        Private Sub setAccessFilename(pFile As String)
            setAccessFilename(pFile, _Mode = eaFormsOperatingModes.Modes.Designer)
        End Sub

        Private Shared Sub setAccessFilename(pFile As String, pDesigner As Boolean)
            If pDesigner Then
                EFCP._AccessDesignerFilename = pFile
            Else
                EFCP._AccessRTFilename = pFile
            End If
        End Sub

        Private Function defaultFilename(Optional pDesigner As Boolean? = Nothing) As String
            If If(pDesigner, _Mode = eaFormsOperatingModes.Modes.Designer) Then
                Return Path.Combine(EFCP.eaFormsDataFolder, "eaFormsDesigner.xml")
            End If
            Return Path.Combine(EFCP.eaFormsDataFolder, "eaFormsRunTime.xml")
        End Function

#End Region

    End Class

    ''' <summary>The content of a form store file.</summary>
    <XmlRoot("eaFormsFormStore")>
    Public Class FormStoreFile
        Public Property DefaultVBScript As String = ""
        Public Property DefaultJScript As String = ""
        <XmlArrayItem("FormDefinition")>
        Public Property FDs As New List(Of FormDefinition)
    End Class

    ''' <summary>
    ''' How the store file keeps what XML does not hold by itself: colours as ARGB hex (alpha
    ''' kept), fonts as their invariant text, images as Base64 PNG.
    ''' </summary>
    Friend Module FS_Format

        Friend Function fromColor(pColor As Color) As String
            Return pColor.ToArgb().ToString("X8")
        End Function

        Friend Function toColor(pText As String) As Color
            If String.IsNullOrEmpty(pText) Then Return Color.Empty
            Return Color.FromArgb(Integer.Parse(pText, Globalization.NumberStyles.HexNumber))
        End Function

        Friend Function fromFont(pFont As Font) As String
            If pFont Is Nothing Then Return Nothing
            Return New FontConverter().ConvertToInvariantString(pFont)
        End Function

        Friend Function toFont(pText As String) As Font
            If String.IsNullOrEmpty(pText) Then Return EFCP.Font
            Return CType(New FontConverter().ConvertFromInvariantString(pText), Font)
        End Function

        Friend Function fromImage(pImage As Image) As String
            If pImage Is Nothing Then Return Nothing
            Using myStream As New MemoryStream
                pImage.Save(myStream, Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(myStream.ToArray)
            End Using
        End Function

        Friend Function toImage(pText As String) As Image
            If String.IsNullOrEmpty(pText) Then Return Nothing
            Using myStream As New MemoryStream(Convert.FromBase64String(pText))
                Return New Bitmap(Image.FromStream(myStream))
            End Using
        End Function

        Private ReadOnly FDSerializer As New XmlSerializer(GetType(FormDefinition))

        ''' <summary>A definition as the store file holds it.</summary>
        Friend Function toText(pFD As FormDefinition) As String
            Dim myText As New Text.StringBuilder
            Using myWriter As Xml.XmlWriter = Xml.XmlWriter.Create(myText, WriterSettings)
                FDSerializer.Serialize(myWriter, pFD)
            End Using
            Return myText.ToString
        End Function

        ''' <summary>Line ends in scripts and notes are kept as they are (as &amp;#xD;).</summary>
        Friend ReadOnly WriterSettings As New Xml.XmlWriterSettings With {.Indent = True, .NewLineHandling = Xml.NewLineHandling.Entitize}

        ''' <summary>A deep copy of a definition, through the store's own format.</summary>
        Friend Function copy(pFD As FormDefinition) As FormDefinition
            Using myReader As New StringReader(toText(pFD))
                Return CType(FDSerializer.Deserialize(myReader), FormDefinition)
            End Using
        End Function

    End Module

End Namespace
