' Keeps one process-wide map from string keys to integers and persists it in the user settings as
' a JSON string. The map is built lazily, under a lock, the first time the property is read or
' when settings load, by deserializing that JSON. Whenever settings are saved, the map is
' serialized back into the same setting. init replaces the map with an empty one and discards any
' entries already loaded.
Imports System.IO
Imports System.Runtime.Serialization.Json
Imports PririLia

Namespace FGControls
Friend Class FG_GUIDElementIDHelper
#Region "Properties"
    Private Shared _GUIDElementDictionary As Dictionary(Of String, Int32)
    ''' <summary>
    ''' If deserialization fails, the exception is only logged and this getter returns Nothing.
    ''' </summary>
    Public Shared ReadOnly Property GUIDElementDictionary() As Dictionary(Of String, Int32)
        Get
            If _GUIDElementDictionary Is Nothing Then
                InitializeDictionary()
            End If
            Return _GUIDElementDictionary
        End Get
    End Property
#End Region
#Region "Constructor"

    ''' <summary>
    ''' The shared constructor runs before any shared member is first used, so both handlers are
    ''' attached before the map can be read or saved.
    ''' </summary>
    Shared Sub New()
        ' These handlers allow Settings to be read at any time.
        AddHandler My.Settings.SettingsLoaded, AddressOf HandleSettingsLoad
        AddHandler My.Settings.SettingsSaving, AddressOf HandleSettingsSaving
    End Sub
#End Region
#Region "Setup/Initialize"
    Friend Shared Sub init()
        Try
             _GUIDElementDictionary = New Dictionary(Of String, Int32)
        Catch e As Exception
            xeaLogger.reportException(e.ToString, "")
        End Try
    End Sub

    Private Shared _initLock As Object = New Object
    Private Shared Sub InitializeDictionary()
        Try
            ' The outer Nothing checks sit outside the lock, so this inner check stops a second
            ' caller from loading the map again.
            SyncLock _initLock
                ' Second check in case this method is called, and demand is initiated during the first caller's execution of this block
                If _GUIDElementDictionary Is Nothing Then
                    ' A missing or empty setting gives an empty map, so the JSON parser is never
                    ' run on an empty string.
                    If String.IsNullOrEmpty(My.Settings.GUIDElementDictionary) Then
                        _GUIDElementDictionary = New Dictionary(Of String, Int32)
                    Else
                        Dim serializer As New DataContractJsonSerializer(GetType(Dictionary(Of String, Int32)))
                        Using stream As New MemoryStream
                            Using writer As New StreamWriter(stream)
                                'Load json
                                writer.Write(My.Settings.GUIDElementDictionary)
                                ' StreamWriter buffers its text, so the flush is needed before
                                ' rewinding; without it ReadObject would find an empty or partial
                                ' stream.
                                writer.Flush()
                                ' Reset to start reading
                                stream.Position = 0
                                _GUIDElementDictionary = DirectCast(serializer.ReadObject(stream), Dictionary(Of String, Int32))
                            End Using
                        End Using
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            xeaLogger.reportException("FG_GUIDElementIDHelper InitializeDictionary  exception", ex.ToString)
        End Try
    End Sub
#End Region
#Region "Settings Event Handlers"
    Private Shared Sub HandleSettingsLoad(sender As Object, e As EventArgs)
        If _GUIDElementDictionary Is Nothing Then
            InitializeDictionary()
        End If
    End Sub
   
    Private Shared Sub HandleSettingsSaving(sender As Object, e As EventArgs)
        Try
            Dim serializer As New DataContractJsonSerializer(GetType(Dictionary(Of String, Int32)))
            Using stream As New MemoryStream
                serializer.WriteObject(stream, _GUIDElementDictionary)
                ' WriteObject leaves the position at the end, so the reader would get an empty
                ' string without this rewind.
                stream.Position = 0  ' Reset to start reading
                Using reader As New StreamReader(stream)
                    My.Settings.GUIDElementDictionary = CType(reader.ReadToEnd, String)
                End Using
            End Using
        Catch ex As Exception
            ' On failure the setting keeps its earlier JSON, so changes made since the last save
            ' are not persisted.
            xeaLogger.reportException("FG_GUIDElementIDHelper HandleSettingsSaving  exception", ex.ToString)
        End Try
    End Sub
#End Region
End Class
End Namespace
