' Finds MDG technology XML files in the EA install folder and the per-user application-data
' folder, indexes them by their Documentation id, and parses a chosen file on demand into
' dictionaries of element and connector stereotypes keyed by stereotype name. The shared
' _ListOfMDGs index is filled by init or getArrayListOfMDGs through getListOfMDGs, and it must be
' built before any lookup by name, because getMDGKeyFromName and getMDGFilename read only that
' index. setMDG and update turn a display name into an id. They then reuse a cached
' MDGDictionaries from MDGStore, or open and parse the file through OpenMDG and ReadMDG, and point
' the two shared current-information properties at that entry. CoreElementType and
' CoreConnectorType answer from the cache only, and each repoints one current dictionary as a side
' effect.
Imports System.IO
Imports System.Xml
Imports PririLia
Imports PririLia.xeaLogger

Namespace MDG
  Public Class MDGInformation
#Region "Variables"
    ''' <summary>
    ''' Cache of parsed MDG files keyed by MDG id. Only update adds entries, and nothing removes or
    ''' refreshes them, so a file edited on disk after its first parse is still served from here. It
    ''' is declared without an As clause, so it is typed Object and calls such as containskey are
    ''' bound at run time.
    ''' </summary>
    Friend Shared MDGStore = New Dictionary(Of String, MDGDictionaries)
    ''' <summary>
    ''' Element names along the path ReadMDG walks: UMLProfiles, any child, a grandchild named
    ''' Content, then Stereotypes, then each Stereotype, whose TaggedValues and AppliesTo children
    ''' supply tags and the core type.
    ''' </summary>
    Const cLevel1 As String = "UMLProfiles"
    Const cLevel2 As String = "Content"
    Const cLevel3 As String = "Stereotypes"
    Const cLevel4 As String = "Stereotype"
    Const cLevel5 As String = "TaggedValues"
    ''' <summary>
    ''' Attribute names shared by the Documentation and Stereotype readers.
    ''' </summary>
    Const cName As String = "name"
    Const cMetaType = "metatype"
    Const cNotes = "notes"
    Const cAppliesTo As String = "AppliesTo"
    ''' <summary>
    ''' Connector stereotypes of the MDG made current most recently; it holds the same dictionary
    ''' object as the MDGStore entry, so changes made through either one are seen by both.
    ''' </summary>
    Private Shared _currentMDGStereoTypedConnectorInformation As New Dictionary(Of String, StereotypedMDGInformation)
    ''' <summary>
    ''' Discovery index keyed by Documentation id; every getListOfMDGs call clears it and rebuilds
    ''' it.
    ''' </summary>
    Private Shared _ListOfMDGs As New Dictionary(Of String, MDGDescriptions)
    ''' <summary>
    ''' When True, discovery skips technologies the repository reports as not enabled; it is only
    ''' read during a scan, so a change takes effect on the next init or getArrayListOfMDGs.
    ''' </summary>
    Public Shared LimitMDGs As Boolean = False
    Private Shared _currentMDGStereoTypedElementInformation As New Dictionary(Of String, StereotypedMDGInformation)
    ''' <summary>
    ''' Readable from outside but assigned only in this class; setMDG, update and CoreConnectorType
    ''' swap the whole dictionary rather than editing it.
    ''' </summary>
    Public Shared Property currentMDGStereoTypedConnectorInformation() As Dictionary(Of String, StereotypedMDGInformation)
      Get
        Return _currentMDGStereoTypedConnectorInformation
      End Get
      Private Set(ByVal pCurrentMDGInformation As Dictionary(Of String, StereotypedMDGInformation))
        _currentMDGStereoTypedConnectorInformation = pCurrentMDGInformation
      End Set
    End Property
    Public Shared Property currentMDGStereoTypedElementInformation() As Dictionary(Of String, StereotypedMDGInformation)
      Get
        Return _currentMDGStereoTypedElementInformation
      End Get
      Private Set(ByVal pCurrentMDGInformation As Dictionary(Of String, StereotypedMDGInformation))
        _currentMDGStereoTypedElementInformation = pCurrentMDGInformation
      End Set
    End Property
#End Region
    ''' <summary>
    ''' All members are Shared, so an instance carries no state of its own.
    ''' </summary>
    Friend Sub New()
    End Sub
#Region "Public routines"
    ''' <summary>
    ''' Rebuilds the discovery index; getListOfMDGs reports its own scan failures, so after a
    ''' failure the index may hold only the files read before it.
    ''' </summary>
    Public Shared Sub init(ByVal pRepository As EA.Repository)
      Try
        getListOfMDGs(pRepository)
      Catch ex As Exception
        reportException("initMDGList exception", ex.ToString)
      End Try
    End Sub
#Region "MDG file functions"
    ''' <summary>
    ''' Rescans both folders on every call and returns one display name per MDG: the alias when it
    ''' is non-empty, else the name. These are the strings that setMDG, update, CoreElementType and
    ''' CoreConnectorType expect. For example, an MDG with name "Sys" and no alias yields "Sys".
    ''' </summary>
    Public Shared Function getArrayListOfMDGs(ByVal pRepository As EA.Repository) As ArrayList
      Dim lResult As New ArrayList
      Try
        getListOfMDGs(pRepository)
        For Each lMDGEntry In _ListOfMDGs
          If lMDGEntry.Value.MDGalias <> "" Then
            lResult.Add(lMDGEntry.Value.MDGalias)
          Else
            lResult.Add(lMDGEntry.Value.MDGname)
          End If
        Next
      Catch ex As Exception
        reportException("getArrayListOfMDGs exception", ex.ToString)
      End Try
      Return lResult
    End Function
    ''' <summary>
    ''' Reads the MDG name from the file
    ''' </summary>
    ''' <param name="pFilename"></param>
    ''' <returns>MDGDescriptions instance</returns>
    ''' <remarks></remarks>
    Public Shared Function ReadMDGFile(ByVal pFilename As String) As MDGDescriptions
      Try
        ' Returns Nothing when the file is missing, fails to load, or has a root other than
        ' MDG.Technology, so callers must test the result.
        Dim lMDGDocument As XmlDocument = OpenMDG(pFilename)
        If Not lMDGDocument Is Nothing Then
          Return GetMDGDescription(lMDGDocument)
        End If
      Catch ex As Exception
        reportException("ReadMDGName exception", ex.ToString)
      End Try
      Return Nothing
    End Function
    Public Shared Function update(ByVal pMDGName As String) As Boolean
      Try
        ' A name that matches no indexed MDG gives no key and then no filename, so the File.Exists
        ' test below fails and False is returned without a message.
        Dim lMDGSrchKey As String = getMDGKeyFromName(pMDGName)
        If MDGStore.ContainsKey(lMDGSrchKey) Then
          ' A cached MDG, also one with no elements and no connectors, becomes the current one.
          currentMDGStereoTypedElementInformation = MDGStore(lMDGSrchKey).MDGelements
          currentMDGStereoTypedConnectorInformation = MDGStore(lMDGSrchKey).MDGconnectors
          Return True
        End If
        ' The filename was recorded during the last scan; the existence check covers a file
        ' removed since then.
        Dim lMDGFilename As String = getMDGFilename(lMDGSrchKey)
        'Process the MDG file
        If Not File.Exists(lMDGFilename) Then ' returns false if file does not exist in the MDG directory
          Return False
        End If
        ' A file that exists but won't load is reported here and shown to the user; OpenMDG has
        ' already logged the load exception itself.
        Dim lMDGDefn As XmlDocument = OpenMDG(lMDGFilename)
        If lMDGDefn Is Nothing Then
          reportApplicationError("updateMDGData - unable to open filename " & lMDGFilename, "")
          eafMsgBox.say("Unable to open MDG file" & vbNewLine & "Filename : " & lMDGFilename, MsgBoxStyle.OkOnly, MsgBoxStyle.Exclamation, "MDG file open error", 0)
          Return False
        End If
        ' ReadMDG returns Nothing on any exception it doesn't handle, such as a duplicate name in
        ' its second pass; nothing is cached then, so a later call parses the file again.
        Dim lMDGDicts As MDGDictionaries = ReadMDG(lMDGDefn)
        If lMDGDicts Is Nothing Then
          Return False
        End If
        ' Add is used because the ContainsKey test above found the key absent.
        MDGStore.Add(lMDGSrchKey, lMDGDicts)
        currentMDGStereoTypedElementInformation = MDGStore(lMDGSrchKey).MDGelements
        currentMDGStereoTypedConnectorInformation = MDGStore(lMDGSrchKey).MDGconnectors
        Return True
      Catch ex As Exception
        reportException("updateMDGData exception", ex.ToString)
      End Try
      Return False
    End Function
    ''' <summary>
    ''' Checks the cache itself so a cached MDG never reaches update; an uncached one goes through
    ''' update's full open-and-parse path.
    ''' </summary>
    Public Shared Function setMDG(ByVal pMDGName As String) As Boolean
      Try
        Dim lMDGSrchKey As String = getMDGKeyFromName(pMDGName)
        If MDGStore.containskey(lMDGSrchKey) Then
          currentMDGStereoTypedElementInformation = MDGStore(lMDGSrchKey).MDGelements
          currentMDGStereoTypedConnectorInformation = MDGStore(lMDGSrchKey).MDGconnectors
          Return True
        End If
        Return update(pMDGName)
      Catch ex As Exception
        reportException("setMDG exception", ex.ToString)
      End Try
      Return False
    End Function
    ''' <summary>
    ''' Maps a stereotype name within an MDG to the core type taken from its AppliesTo entry or from
    ''' its generalized base. For example, a stereotype applied to type "Class" gives "Class". It
    ''' reads MDGStore only, so it returns "" until setMDG or update has loaded that MDG, and also
    ''' for an unknown MDG or stereotype.
    ''' </summary>
    Public Shared Function CoreElementType(ByVal pMDG As String, pMDGType As String) As String
      Try
        Dim lMDG As String = getMDGKeyFromName(pMDG)
        If lMDG <> "" Then
          If MDGStore.containskey(lMDG) Then
            ' The current element dictionary is switched to this MDG even when the stereotype
            ' turns out not to be in it.
            currentMDGStereoTypedElementInformation = MDGStore(lMDG).MDGelements
            If currentMDGStereoTypedElementInformation.ContainsKey(pMDGType) Then
              Dim lMDGInfo As StereotypedMDGInformation = currentMDGStereoTypedElementInformation.Item(pMDGType)
              Return lMDGInfo.MDGType
            End If
          End If
        End If
      Catch ex As Exception
        reportException("CoreElementForMDGElementType exception", ex.ToString)
      End Try
      Return ""
    End Function
    ''' <summary>
    ''' The connector counterpart of CoreElementType: same cache-only lookup and "" results, and it
    ''' switches the current connector dictionary.
    ''' </summary>
    Public Shared Function CoreConnectorType(ByVal pMDG As String, pMDGType As String) As String
      Try
        Dim lMDG As String = getMDGKeyFromName(pMDG)
        If lMDG <> "" Then
          If MDGStore.containskey(lMDG) Then
            currentMDGStereoTypedConnectorInformation = MDGStore(lMDG).MDGconnectors
            If currentMDGStereoTypedConnectorInformation.ContainsKey(pMDGType) Then
              Dim lMDGInfo As StereotypedMDGInformation = currentMDGStereoTypedConnectorInformation.Item(pMDGType)
              Return lMDGInfo.MDGType
            End If
          End If
        End If
      Catch ex As Exception
        reportException("CoreConnectorForMDGElementType exception", ex.ToString)
      End Try
      Return ""
    End Function
#End Region
#End Region
#Region "Private routines"
#Region "MDG File handling"
    ''' <summary>
    ''' Builds a list of MDGs from the files held in various directories
    ''' </summary>
    ''' <returns>Dictionary of MDGDescriptions</returns>
    ''' <remarks></remarks>
    Private Shared Function getListOfMDGs(ByVal pRepository As EA.Repository) As Dictionary(Of String, MDGDescriptions)
      Dim lMDGName As String = ""
      Try
        ' Cleared first so that removed or now-disabled files drop out; if the scan throws part
        ' way, the index keeps only what was added before that.
        _ListOfMDGs.Clear()
        Dim lMDG As MDGDescriptions
        ' The install path is read from the current user's registry hive and the MDGTechnologies
        ' subfolder is appended; the scan is skipped when that folder doesn't exist.
        Dim lHomeDir As Object = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\Sparx Systems\EA400\EA\", "Install Path", Nothing) & "\MDGTechnologies"
        If Directory.Exists(lHomeDir) Then
          Dim lDI As DirectoryInfo = New DirectoryInfo(lHomeDir)
          ' GetFiles without options lists only the top folder, so technologies in subfolders are
          ' not found.
          Dim lFIs() As FileInfo = lDI.GetFiles
          For Each lFI As FileInfo In lFIs
            If lFI.Extension <> ".xml" Then Continue For
            lMDG = ReadMDGFile(lFI.FullName)
            If Not lMDG Is Nothing Then
              lMDGName = lMDG.MDGid
              ' Filtering on enabled technologies takes effect only when LimitMDGs is True.
              If LimitMDGs And Not pRepository.IsTechnologyEnabled(lMDG.MDGid) Then
                Continue For
              End If
              ' The first file seen for an id wins. The install folder is scanned before the
              ' per-user folder, so a later file with the same id is only logged, and a file with
              ' an empty id is never indexed.
              If _ListOfMDGs.ContainsKey(lMDGName) Then
                xeaLogger.write("getListofMDG's Duplicate user MDG files MDG Name  = " & lMDG.MDGname & " File name = " & lFI.FullName, PririLia.xeaLogger.XEALogLevel.info)
              Else
                If lMDGName <> "" Then
                  lMDG.FullFilename = lFI.FullName
                  _ListOfMDGs.Add(lMDGName, lMDG)
                End If
              End If

            End If
          Next
        End If
        ' Second scan, over the per-user roaming application-data folder, keeping the same rules
        ' as the first.
        Dim lUserDir As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        Dim lMDGDef As String = lUserDir & "\Sparx Systems\EA\MDGTechnologies"
        If Directory.Exists(lMDGDef) Then
          Dim lDI As DirectoryInfo = New DirectoryInfo(lMDGDef)
          Dim lFIs() As FileInfo = lDI.GetFiles
          Dim lFI As FileInfo = Nothing
          For Each lFI In lFIs
            If lFI.Extension <> ".xml" Then Continue For
            lMDG = ReadMDGFile(lFI.FullName)
            If Not lMDG Is Nothing Then
              lMDGName = lMDG.MDGid
              If LimitMDGs And Not pRepository.IsTechnologyEnabled(lMDG.MDGid) Then
                Continue For
              End If
              If _ListOfMDGs.ContainsKey(lMDGName) Then
                xeaLogger.write("getListofMDG's Duplicate user MDG files MDG Name  = " & lMDG.MDGname & " File name = " & lFI.FullName, PririLia.xeaLogger.XEALogLevel.info)
              Else
                If lMDGName <> "" Then
                  lMDG.FullFilename = lFI.FullName
                  _ListOfMDGs.Add(lMDGName, lMDG)
                End If
              End If

            End If
          Next
        End If

      Catch ex As Exception
        reportException("getListOfMDGs exception", ex.ToString)
      End Try
      Return _ListOfMDGs
    End Function
    ''' <summary>
    ''' Matches in the same way getArrayListOfMDGs builds display names: against the alias when one
    ''' is set, else against the name, so an MDG that has an alias can't be found by its name. The
    ''' first match in enumeration order wins, and "" is returned when nothing matches.
    ''' </summary>
    Private Shared Function getMDGKeyFromName(ByVal pMDGName As String) As String
      Try
        For Each lMDG In _ListOfMDGs
          If lMDG.Value.MDGalias <> "" Then
            If lMDG.Value.MDGalias = pMDGName Then
              Return lMDG.Key
            End If
          Else
            If lMDG.Value.MDGname = pMDGName Then
              Return lMDG.Key
            End If
          End If
        Next
      Catch ex As Exception
        reportException("getMDGKeyFromName exception", ex.ToString)
      End Try
      Return ""
    End Function
    ''' <summary>
    ''' Obtains the MDG name from the XML document provided
    ''' </summary>
    ''' <param name="pMDGDocument">XmlDocument containing the XML from the file</param>
    ''' <returns>MDGDescriptions instance</returns>
    ''' <remarks></remarks>
    Private Shared Function GetMDGDescription(ByVal pMDGDocument As XmlDocument) As MDGDescriptions
      ' Takes id, name and alias from the first Documentation child of an MDG.Technology root and
      ' returns at once, so any later Documentation element is ignored. A missing attribute leaves
      ' that field at its default, and a root with no Documentation child falls through to
      ' Nothing.
      Try
        Dim myMDG As New MDGDescriptions
        Dim myElement As XmlNode
        If pMDGDocument Is Nothing Then
          Return Nothing
        End If
        'MDG file contents
        myElement = pMDGDocument.DocumentElement
        Dim connector As String = ""
        Dim element As String = ""
        If myElement.Name = "MDG.Technology" Then
          For Each myLevel2Node As XmlNode In myElement.ChildNodes
            If myLevel2Node.Name = "Documentation" Then
              connector = ""
              element = ""
              For Each attr As Xml.XmlAttribute In myLevel2Node.Attributes
                Select Case attr.Name
                  Case "id"
                    myMDG.MDGid = attr.Value
                  Case cName
                    myMDG.MDGname = attr.Value
                  Case "alias"
                    myMDG.MDGalias = attr.Value
                End Select
              Next
              Return myMDG
            End If
          Next
        Else
          xeaLogger.write("GetMDG Description - non MDG file presented")
          Return Nothing
        End If
      Catch ex As Exception
        reportException("GetMDG Description exception", ex.ToString)
      End Try
      Return Nothing
    End Function
    ''' <summary>
    ''' Despite the parameter name, the value is compared with MDGid; callers pass the key from
    ''' getMDGKeyFromName. Returns "" when no entry matches.
    ''' </summary>
    Private Shared Function getMDGFilename(ByVal pMDGname As String) As String
      Try
        Dim lMDG As MDGDescriptions = Nothing
        For Each lMDGEntry In _ListOfMDGs
          lMDG = lMDGEntry.Value
          If lMDG.MDGid = pMDGname Then
            Return lMDG.FullFilename
          End If
        Next
      Catch ex As Exception
        reportException("getMDGFilename exception", ex.ToString)
      End Try
      Return ""
    End Function
    ''' <summary>
    ''' Opens the MDG file 
    ''' </summary>
    ''' <param name="pFilename">Contains the name of the XML file to be opened</param>
    ''' <returns>XMLDocument object containing the MDG file contents</returns>
    ''' <remarks></remarks>
    Private Shared Function OpenMDG(ByVal pFilename As String) As XmlDocument
      ' Returns Nothing for an empty name, a missing file or XML that fails to load; load failures
      ' are reported with their message only and are not rethrown.
      Try
        Dim MDGDefn As XmlDocument = New XmlDocument
        If pFilename = "" Then
          Return Nothing
        End If
        If Not System.IO.File.Exists(pFilename) Then
          Return Nothing
        End If
        Try
          MDGDefn.Load(pFilename)
        Catch ex As Exception
          reportException("Exception when loading XML for file : " & pFilename & " Message : " & ex.Message, "")
          Return Nothing
        End Try
        Return MDGDefn
      Catch ex As Exception
        reportException("Open MDG file exception", ex.ToString)
      End Try
      Return Nothing
    End Function
    ''' <summary>
    ''' Parses in two passes. The first reads each Stereotype's attributes, tagged values and
    ''' AppliesTo types, and files it as an element or a connector. A stereotype with a generalizes
    ''' attribute is set aside and gets its core type in the second pass, from an element stereotype
    ''' already read.
    ''' </summary>
    Private Shared Function ReadMDG(ByVal myXMLDocument As XmlDocument) As MDGDictionaries
      Dim lMDGDict As MDGDictionaries
      Dim lelement As Boolean
      Dim lconnector As Boolean
      Try
        lMDGDict = New MDGDictionaries
        Dim lStereotypeInfoList As ArrayList = New ArrayList
        Dim lGeneralizeList As ArrayList = New ArrayList
        Dim NameSpaceManager As New XmlNamespaceManager(myXMLDocument.NameTable)
        Dim myElement As XmlNode
        lconnector = False
        lelement = False
        NameSpaceManager.AddNamespace("", "")
        'MDG file contents
        myElement = myXMLDocument.DocumentElement
        Dim lNameItem As String = ""
        Dim lStereoTypeInfo As StereotypedMDGInformation = Nothing
        ' Only children of the root named UMLProfiles are searched; anything else in the file is
        ' skipped.
        For Each myLevel2Node As XmlNode In myElement.ChildNodes
          If myLevel2Node.Name = cLevel1 Then
            ' search children for content child - should be children of content
            For Each content As Object In myLevel2Node.ChildNodes
              For Each cNode As Object In content.childnodes
                If cNode.name = cLevel2 Then
                  For Each stereotype As Object In cNode.childnodes
                    If stereotype.name = cLevel3 Then
                      ' Enumerating an XmlNode directly yields its child nodes.
                      For Each myLevel4Node As Object In stereotype
                        ' Reset for every child, so comments and whitespace nodes under
                        ' Stereotypes start with no name.
                        lNameItem = ""
                        If myLevel4Node.name = cLevel4 Then ' Stereotype level
                          ' The flags are reset per stereotype so the previous stereotype's
                          ' classification doesn't carry over.
                          lconnector = False
                          lelement = False
                          Dim MetaType As String = ""
                          Dim lNotes As String = ""
                          Dim lBaseTypeInfo As String = ""
                          Dim lGeneralize As String = ""
                          For Each attr As Xml.XmlAttribute In myLevel4Node.attributes
                            Select Case attr.Name
                              Case cName
                                lNameItem = attr.Value
                              Case cMetaType
                                MetaType = attr.Value
                              Case "baseStereotypes"
                                lBaseTypeInfo = attr.Value
                              Case "generalizes"
                                lGeneralize = attr.Value
                              Case cNotes
                                lNotes = attr.Value
                            End Select
                          Next
                          ' With no metatype, the generalized stereotype's name is kept as
                          ' Metatype. The second pass looks up the base by the generalized name.
                          If MetaType = "" And lGeneralize <> "" Then MetaType = lGeneralize
                          ' A named stereotype with a generalizes attribute is set aside and skips
                          ' its tagged values and AppliesTo entirely. For example, name="SubBlock"
                          ' generalizes="Block" with no metatype is stored with Metatype "Block"
                          ' and later takes Block's core type.
                          If lNameItem <> "" Then
                            lStereoTypeInfo = New StereotypedMDGInformation(lNameItem, MetaType, lNotes)
                            If lGeneralize <> "" Then
                              lStereotypeInfoList.Add(lStereoTypeInfo)
                              lGeneralizeList.Add(lGeneralize)
                              Continue For
                            End If
                          End If
                          Dim lListOfTagInfo As ArrayList = New ArrayList
                          If lNameItem <> "" Then
                            For Each tagGroupList As Object In myLevel4Node.childnodes
                              If tagGroupList.name = cLevel5 Then
                                For Each tagDefn As Object In tagGroupList.childnodes
                                  ' One TagItem is stored for every child of TaggedValues, even
                                  ' one with no name attribute; attributes outside the listed
                                  ' cases are ignored.
                                  Dim lTagItem As New TagItem
                                  For Each lTagInfo As Object In tagDefn.attributes
                                    Select Case lTagInfo.name
                                      Case cName
                                        lListOfTagInfo.Add(lTagInfo.value)
                                        lTagItem.tTagname = lTagInfo.value
                                      Case "type"
                                        lTagItem.tType = lTagInfo.value
                                      Case "description"
                                        lTagItem.tDescription = lTagInfo.Value
                                      Case "unit"
                                        lTagItem.tUnit = lTagInfo.Value
                                      Case "values"
                                        lTagItem.tValues = lTagInfo.Value
                                      Case "default"
                                        lTagItem.tDefault = lTagInfo.Value
                                    End Select
                                  Next
                                  lStereoTypeInfo.TagItems.Add(lTagItem)
                                Next
                              End If
                              ' Each Apply type is tried first as a supported element type, then
                              ' as a connector type. With several Apply entries the last valid one
                              ' sets MDGType, and both flags can end up True.
                              If tagGroupList.name = cAppliesTo Then
                                For Each tylist As Object In tagGroupList.childnodes
                                  If tylist.name = "Apply" Then
                                    For Each att As XmlAttribute In tylist.Attributes
                                      If att.Name = "type" Then
                                        Try
                                          If xeaObject.xeaElement.isValidSupportedElementType(att.Value) Then
                                            lStereoTypeInfo.MDGType = att.Value
                                            lelement = True
                                            Continue For
                                          End If
                                          If xeaObject.xeaConnector.isValidConnectorType(att.Value) Then
                                            lStereoTypeInfo.MDGType = att.Value
                                            lconnector = True
                                            Continue For
                                          End If
                                          xeaLogger.write("ReadMDG - invalid item " & att.Value)
                                        Catch nsi As NotImplementedException
                                          Dim str As String = nsi.ToString()
                                        End Try

                                      End If
                                    Next
                                    ' Within an Apply, a Property whose name attribute is
                                    ' _tagGroupings supplies TagGroupings from its value
                                    ' attribute.
                                    For Each sNotes As XmlElement In tylist.childnodes
                                      If sNotes.name = "Property" Then
                                        Dim pProperty As Object = sNotes.attributes(cName).value
                                        If pProperty = "_tagGroupings" Then
                                          lStereoTypeInfo.TagGroupings = sNotes.attributes("value").value
                                        End If
                                      End If
                                    Next
                                  End If
                                Next
                              End If
                            Next
                          End If
                          Try
                            ' The connector flag is tested first, so a stereotype that matched
                            ' both kinds goes into MDGconnectors only. One that matched neither is
                            ' logged and dropped.
                            If lconnector = True Then
                              lMDGDict.MDGConnectors.Add(lNameItem, lStereoTypeInfo)
                              Continue For
                            Else
                              If lelement = True Then
                                lMDGDict.MDGElements.Add(lNameItem, lStereoTypeInfo)
                                Continue For
                              End If
                            End If
                            xeaLogger.write("ReadMDG unknown taginfo")
                          Catch ex As Exception
                            reportException("Add in Read MDG exception", ex.ToString)
                          End Try

                        End If
                      Next
                    End If
                  Next
                End If
              Next
            Next
          End If
        Next
        ' Second pass: a parked stereotype takes the core type of the element stereotype named by
        ' its generalizes attribute. If no such entry is in MDGElements, it is dropped without a
        ' log entry. A duplicate name makes Add throw, and the outer Catch then makes ReadMDG
        ' return Nothing.
        For lIndex As Integer = 0 To lStereotypeInfoList.Count - 1
          ' Both lists were appended together, so one index pairs a stereotype with its
          ' generalizes value. Entries are resolved once, in list order: if A generalizes B and B
          ' generalizes an element C, A resolves only when B comes before A in the file.
          Dim lStereoInfo As StereotypedMDGInformation = lStereotypeInfoList(lIndex)
          Dim lBaseName As String = CStr(lGeneralizeList(lIndex))
          If lMDGDict.MDGelements.containskey(lBaseName) Then
            Dim lBaseStereotype As StereotypedMDGInformation = lMDGDict.MDGelements.Item(lBaseName)
            lStereoInfo.MDGType = lBaseStereotype.MDGType
            lMDGDict.MDGelements.Add(lStereoInfo.StereotypedItem, lStereoInfo)
          End If
        Next
        ' The dictionaries are returned even when both are empty; update then caches and selects
        ' that empty MDG.
        Return lMDGDict
      Catch ex As Exception
        reportException("Read MDG exception", ex.ToString)
      End Try
      Return Nothing
    End Function
    ''' <summary>
    ''' Can use the repository models to obtain the stereotype for the type item. Remove what metatype is not stored when reading a configuration file
    ''' </summary>
    ''' <param name="pMDG">Name of the MDG</param>
    ''' <param name="pMDGType">MDG's 'core' type e.g. SysUC, SysComp etc. alternatively VelriNex.xeaobject.xeaelement.SupportedElements.xxx</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function StereotypeForMDGElementType(ByVal pMDG As String, pMDGType As String) As String
      Try
        Dim lMDG As String = getMDGKeyFromName(pMDG)
        If lMDG <> "" Then
          currentMDGStereoTypedElementInformation = MDGStore(lMDG).MDGelements
          If currentMDGStereoTypedElementInformation.ContainsKey(pMDGType) Then
            Dim lMDGInfo As StereotypedMDGInformation = currentMDGStereoTypedElementInformation.Item(pMDGType)
            Return lMDGInfo.MDGType
          End If
        End If
      Catch ex As Exception
        reportException("StereotypeForMDGElementType exception", ex.ToString)
      End Try
      Return ""
    End Function
    Private Shared Function isValidConnectorType(p1 As String) As Boolean
      Return True
    End Function
#End Region
#End Region
  End Class

End Namespace
