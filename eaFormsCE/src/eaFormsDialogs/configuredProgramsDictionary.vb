Imports PririLia

Namespace eaFormsDialogs
''' <summary>
''' Keeps one shared map from file extension to program, stored as JSON in the user setting
''' configuredProgramsDictionary. All state is shared; creating an instance only triggers loading.
''' </summary>
Friend Class configuredProgramsDictionary

#Region "members"
    ' this class holds the configured programs 
    ' in a json format inside the standard settings
    ' it offers methods to access the dictionary
    Private Shared _configuredProgramsDictionary As Dictionary(Of String, String)
    Private Shared _initLock As New Object
#End Region

    ' auto property to access the configured programs dictionary
    ' autoInitialize
    Public Shared ReadOnly Property g() As Dictionary(Of String, String)
        Get
            ' Cheap check outside the lock; InitializeDictionary checks again inside it, so only
            ' one thread loads.
            If _configuredProgramsDictionary Is Nothing Then InitializeDictionary()
            Return _configuredProgramsDictionary
        End Get
    End Property

    ' the names the dialogs use for g
    Friend Shared ReadOnly Property dictionaryConfiguredPrograms() As Dictionary(Of String, String)
        Get
            Return g
        End Get
    End Property
    Friend Shared ReadOnly Property extensions() As Dictionary(Of String, String)
        Get
            Return g
        End Get
    End Property

    ' a hack on the g property
    ' it allows you to deserialize the current g within
    ' debugging mode with watch
    Public Shared Function getDictionary() As Dictionary(Of String, String)
        ' Does not initialize, so it returns Nothing until g, init or New has run.
        Return _configuredProgramsDictionary
    End Function

#Region "methods"

    ''' <summary>
    ''' An empty setting yields only the entry "*" -&gt; notepad++.exe, which is not written back
    ''' until the first Add. Malformed JSON makes ReadObject throw.
    ''' </summary>
    Private Shared Sub InitializeDictionary()

        ' in case this method is called from two different, unsynchronized threads
        SyncLock _initLock
            ' if g has not been initialized
            If _configuredProgramsDictionary Is Nothing Then
                ' initialise g

                'attempt to initialize g from the settings
                If System.String.IsNullOrEmpty(My.Settings.configuredProgramsDictionary) Then
                    ' if the settings version is empty, initialise g with some standard entries
                    _configuredProgramsDictionary = New Dictionary(Of String, String)
                    ' default program for "*" is: notepad++
                    _configuredProgramsDictionary.Add("*", "notepad++.exe")

                Else
                    ' if the settings version is not empty, unserialize it into g
                    Dim ser = New System.Runtime.Serialization.Json.DataContractJsonSerializer(GetType(Dictionary(Of String, String)))
                    Using ms As System.IO.MemoryStream = New System.IO.MemoryStream()
                        Using sw As New System.IO.StreamWriter(ms)
                            sw.Write(My.Settings.configuredProgramsDictionary)
                            ' Flush before rewinding, or the buffered text never reaches the
                            ' stream the serializer reads.
                            sw.Flush()
                            ms.Position = 0
                            ' return a new dictionary
                            _configuredProgramsDictionary = CType(ser.ReadObject(ms), Dictionary(Of String, String))
                        End Using
                    End Using
                End If
            End If
        End SyncLock

    End Sub

    ''' <summary>
    ''' Replaces the whole setting with the current map and writes it to disk.
    ''' </summary>
    Private Shared Sub SaveSettings()

        'serialize g to json into the standard settings:
        Dim ser = New System.Runtime.Serialization.Json.DataContractJsonSerializer(GetType(Dictionary(Of String, String)))
        Using ms As System.IO.MemoryStream = New System.IO.MemoryStream()
            ' serialize the current dictionary
            ser.WriteObject(ms, _configuredProgramsDictionary)

            'save the serialized object into settings
            ms.Position = 0
            ' read the stream from the beginning
            Using rdr As New System.IO.StreamReader(ms)
                ' save the tiny string to the settings
                My.Settings.configuredProgramsDictionary = rdr.ReadToEnd()
                My.Settings.Save()
            End Using

        End Using

    End Sub


    ' when the class is instantiated the settings will be loaded 
    ' into the dictionary
    Public Sub New()
        Try
            InitializeDictionary()
        Catch ex As Exception
            ' A load failure is only logged; the map stays Nothing and the next access to g tries
            ' again.
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    ' loads the dictionary without creating an instance
    Friend Shared Sub init()
        ' Unlike New, exceptions from loading reach the caller.
        InitializeDictionary()
    End Sub

    ' add a program to the json dictionary 
    Friend Shared Sub Add(ByVal pFileExtension As String, ByVal pProgramFullExecutionString As String)
        Try
            ' Uses the field, not g, so the map must be loaded first; otherwise the error is only
            ' logged and nothing is saved. Keys compare case-sensitively, so ".TXT" and ".txt" are
            ' separate entries.
            If _configuredProgramsDictionary.ContainsKey(pFileExtension) Then
                ' if the extension is already known, update the program
                _configuredProgramsDictionary(pFileExtension) = pProgramFullExecutionString
            Else
                ' if the extension is not known yet, add it to the dictionary
                _configuredProgramsDictionary.Add(pFileExtension, pProgramFullExecutionString)
            End If
            ' Saved on every call; if saving fails, the in-memory change still stands.
            SaveSettings()
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' The "*" entry is returned only for the key "*" itself and is never used as a fallback.
    ''' </summary>
    Friend Shared Function getProgram(ByVal pFileExtension As String) As String
        ' delivers an empty string if the extension hasn't been defined before 
        Try
            ' deliver nothing for unknown extensions
            ' because program execution is configured by extension
            '   and a default would activate the default program for all extensions
            Return If(_configuredProgramsDictionary.ContainsKey(pFileExtension), _configuredProgramsDictionary(pFileExtension), "")
        Catch ex As Exception
            xeaLogger.reportException(ex.ToString, "")
        End Try
        Return ""
    End Function
#End Region

End Class
End Namespace
