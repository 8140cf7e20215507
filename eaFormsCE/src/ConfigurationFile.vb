Imports xea = PririLia
Imports System.IO
Friend Class ConfigurationFile
    Implements IDisposable
#Region "Properties and Constants"
    ''' <summary>
    ''' Holds the DATE value read from the configuration file by loadConfigurationFile, as a
    ''' yyyyMMddHH number, or the current hour stamp when the file's value is not older than
    ''' My.Settings.LastConfigurationFileDate or is zero.
    ''' </summary>
    Friend newconfigDate As UInt32 = 0
    ''' <summary>
    ''' Values of every MDG line from each successful load, kept in file order. Repeated loads
    ''' append and never clear, so an entry listed twice is processed twice by UpdateMDGs.
    ''' </summary>
    Private mdgfiles As New ArrayList
    ''' <summary>
    ''' Raw "name:value" strings from US lines. UpdateUserSettings parses them.
    ''' </summary>
    Private UserSettings As New ArrayList
    ''' <summary>
    ''' Source of the form definition file from the last FD line read. UpdateFD and UpdateLocalFD
    ''' overwrite it with its quote-stripped or environment-expanded form.
    ''' </summary>
    Private FDFileName As String = ""
    Const cHttp As String = "http://"
    Const cHttps As String = "https://"
    ''' <summary>
    ''' Shared by GetConfigurationFile, UpdateMDGs and UpdateFD, and disposed in Dispose.
    ''' GetConfigurationFile replaces it with a new client on every web load, so only the most
    ''' recently assigned client is disposed.
    ''' </summary>
    Private myWebClient As System.Net.WebClient
#End Region

    Public Sub New(pRepository As EA.Repository)
        ' The repository is stored in shared library state rather than in this instance;
        ' UpdateMDGs later reads it from there to activate MDG technologies.
        eaFormslibrary.EFCP.eaf_Repository = pRepository
    End Sub


    ' Implement IDisposable.
    ' Do not make this method virtual.
    ' A derived class should not be able to override this method.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(disposing:=True)
        ' This object will be cleaned up by the Dispose method.
        ' Therefore, you should call GC.SupressFinalize to
        ' take this object off the finalization queue
        ' and prevent finalization code for this object
        ' from executing a second time.
        GC.SuppressFinalize(Me)
    End Sub
    ' Dispose(disposing As Boolean) executes in two distinct scenarios.
    ' If disposing equals true, the method has been called directly
    ' or indirectly by a user's code. Managed and unmanaged resources
    ' can be disposed.
    ' If disposing equals false, the method has been called by the
    ' runtime from inside the finalizer and you should not reference
    ' other objects. Only unmanaged resources can be disposed.
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        ' Any exception raised while disposing the client is reported through xeaLogger and not
        ' rethrown, so Dispose never fails to its caller.
        Try
            ' If disposing equals true, dispose all managed
            ' and unmanaged resources.
            If disposing Then
                ' Dispose managed resources.
                If Not (myWebClient) Is Nothing Then
                    myWebClient.Dispose()
                End If

            End If
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub


    ''' <summary>
    ''' Reads the file through GetConfigurationFile and fills mdgfiles, UserSettings and FDFileName;
    ''' call it before UpdateMDGs, UpdateUserSettings or UpdateFD, which only act on what it stored.
    ''' Returns True even when the file is missing or empty, because that just yields an empty list;
    ''' returns False only when parsing throws, for example on a non-numeric DATE value.
    ''' </summary>
    Public Function loadConfigurationFile(pConfigurationFileName As String) As Boolean
        Try
            ' The configuration file
            Dim lConFilName As String
            ' A Nothing argument compares equal to "" in Visual Basic, so it also takes the
            ' empty-name path, which produces an empty list and leaves all settings untouched.
            If pConfigurationFileName <> "" Then
                lConFilName = pConfigurationFileName
            Else
                lConFilName = ""
            End If
            If lConFilName = "" Then
                xea.xeaLogger.write("No configuration filename", xea.xeaLogger.XEALogLevel.Info, "")
            End If


            ' Lines come back raw, including blank lines and lines without a brace, which the
            ' split below simply skips.
            Dim lCF As ArrayList = GetConfigurationFile(lConFilName)

            Dim strAction As String = ""
            If lCF.Count > 0 Then
                Dim str As String
                For Each str In lCF
                    ' Each line has the form TAG{value}. For example, "MDG{c:\t\a.xml}" splits
                    ' into "MDG" and "c:\t\a.xml}". Text after a second "{" lands in sp(2) and is
                    ' ignored, so values cannot contain a brace.
                    Dim sp() As String = str.Split(CChar("{"))
                    If sp.Length > 1 Then
                        'get rid of last curly
                        If sp(1).Length > 1 Then
                            ' Drops the final character, assumed to be the closing brace. A
                            ' one-character remainder such as "}" from "X{}" is kept unchanged.
                            sp(1) = Strings.Left(sp(1), sp(1).Length - 1)
                        End If
                      
                        If (sp(0) = "DATE") Then
                            ' A non-numeric or negative value throws here, which aborts the whole
                            ' load and makes the method return False with no lists filled.
                            newconfigDate = Convert.ToUInt32(sp(1))

                            ' Only the first DATE line counts; later ones are ignored.
                            Exit For
                        End If
                    End If
                Next
                ' Example with a stored value of 150: a file DATE of 120 is kept, while 150, 200
                ' or a missing DATE (0) are replaced by the current hour stamp from getDateStamp.
                If newconfigDate >= My.Settings.LastConfigurationFileDate Or newconfigDate = 0 Then
                    newconfigDate = getDateStamp()
                End If

                ' Second pass over the same lines; the DATE pass above must finish first so
                ' newconfigDate is settled before anything else is collected.
                For Each str In lCF
                    Dim sp() As String = str.Split(CChar("{"))
                    If sp.Length > 1 Then
                        'get rid of last curly
                        If sp(1).Length > 1 Then
                            sp(1) = Strings.Left(sp(1), sp(1).Length - 1)
                        End If

                        ' Tags match case-sensitively and without trimming, so " MDG" or "mdg"
                        ' fall through silently. MDG and US values accumulate, while for FD the
                        ' last line wins.
                        Select Case sp(0)
                            Case "MDG"
                                mdgfiles.Add((sp(1)))
                            Case "TEST"
                                Dim sTestvalue As String = sp(1)
                            Case "FD"
                                FDFileName = sp(1)
                            Case "US" 'user setting
                                UserSettings.Add(sp(1))
                        End Select
                    End If
                Next

            End If

            Return True
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function

    ' A name starting with http:// or https:// is downloaded; any other name is a file path.
    Private Function isWebAddress(pName As String) As Boolean
        Return Strings.Left(pName, Len(cHttp)) = cHttp OrElse Strings.Left(pName, Len(cHttps)) = cHttps
    End Function

    Private Function getDateStamp() As UInt32
        Try
            ' Ten digits of year, month, day and 24-hour hour. This stays within UInt32 (maximum
            ' 4294967295) for any four-digit year below 4295.
            Dim dstr As String = DateTime.Now.ToString("yyyyMMddHH")

            Dim rval As UInt32 = Convert.ToUInt32(dstr)
            Return rval

        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
        ' Zero is returned only after a reported conversion failure; loadConfigurationFile treats
        ' zero as "no date".
        Return 0
    End Function
    ''' <summary>
    ''' Returns the lines of a local file, or of a URL downloaded first into the application data
    ''' eaForms folder. A missing file yields an empty list. Any exception is reported and the lines
    ''' read so far are returned, so callers never see an exception.
    ''' </summary>
    Public Function GetConfigurationFile(ConfigurationFileName As String) As ArrayList
        Dim cfglist As New ArrayList
        Try

            If isWebAddress(ConfigurationFileName) Then
                Dim apdata As String = System.Environment.GetFolderPath(
                Environment.SpecialFolder.ApplicationData)

                Dim directoryData As String = apdata & "\DorviBex\eaForms\"
                If Not System.IO.Directory.Exists(directoryData) Then
                    System.IO.Directory.CreateDirectory(directoryData)
                End If
                ' The download is kept as a second-stamped copy, so each web load leaves a new
                ' Backup_..._ConfigFile.txt file behind instead of overwriting an earlier one.
                Dim lRetFilename As String = directoryData & "Backup_" & String.Format("{0:yyyyMMdd_HHmmss}", DateTime.Now) & "_ConfigFile.txt"

                Dim u As New Uri(ConfigurationFileName)
                ' Any previous client in the field is replaced without being disposed here; only
                ' the final one is released by Dispose.
                myWebClient = New System.Net.WebClient()
                myWebClient.DownloadFile(u, lRetFilename)


                If System.IO.File.Exists(lRetFilename) Then
                    Using sr As IO.StreamReader = New IO.StreamReader(lRetFilename)
                        Dim index As Integer = 0
                        While sr.EndOfStream = False
                            cfglist.Add(sr.ReadLine)
                        End While
                    End Using
                End If


            Else
                ' An empty name also ends up here, and File.Exists returns False for it, so no
                ' exception is raised.
                If System.IO.File.Exists(ConfigurationFileName) Then
                    Using sr As IO.StreamReader = New IO.StreamReader(ConfigurationFileName)
                        Dim index As Integer = 0
                        While sr.EndOfStream = False
                            cfglist.Add(sr.ReadLine)
                        End While
                    End Using

                End If
            End If

        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return cfglist
    End Function

    ''' <summary>
    ''' For each MDG entry, strips quotes, expands a leading %VAR%, brings the file into the
    ''' application data MDGTechnologies folder under its own file name, keeping a .bak copy of any
    ''' file it replaces, then activates the technology read from that copy. Failures on one entry
    ''' are logged and the loop moves on, except exceptions outside the inner handlers, which end
    ''' the whole loop through the outer catch.
    ''' </summary>
    Friend Sub UpdateMDGs()
        Try
            If mdgfiles.Count > 0 Then
                Dim apdata As String = System.Environment.GetFolderPath(
                Environment.SpecialFolder.ApplicationData)

                Dim directoryData As String = apdata & "\Sparx Systems\EA\MDGTechnologies\"
                If Not System.IO.Directory.Exists(directoryData) Then
                    System.IO.Directory.CreateDirectory(directoryData)
                End If


                Dim str As String
                For Each str In mdgfiles
                    ' Quotes are removed anywhere in the string, not just at the ends, so "\"c:\a
                    ' b\x.xml\"" becomes c:\a b\x.xml.
                    str = str.Replace("""", "").Trim
                    str = replaceEnvironment(str)
                    ' A value ending in a path separator has no file name and is skipped, since
                    ' there would be nothing to name the local copy.
                    Dim shortfile As String = System.IO.Path.GetFileName(str)
                    If shortfile = "" Then
                        Continue For
                    End If
                    Dim lRetFilename As String = ""

                    ' Entries with the same file name from different sources map to the same local
                    ' file, so the later entry replaces the earlier one.
                    lRetFilename = directoryData & shortfile

                    If isWebAddress(str) Then
                        'download from remote location
                        Dim downloadClient As New System.Net.WebClient()
                        Dim BackupFileName As String = ""
                        If System.IO.File.Exists(lRetFilename) Then
                            ' ChangeExtension replaces the MDG file's own extension, so x.xml
                            ' becomes Backup_<stamp>_x.bak. The stamp is to the second, so two
                            ' backups of one name within a second would collide.
                            BackupFileName = directoryData & "Backup_" & String.Format("{0:yyyyMMdd_HHmmss}", DateTime.Now) & "_" & shortfile
                            BackupFileName = System.IO.Path.ChangeExtension(BackupFileName, ".bak")
                            ' The old file is moved away rather than copied, so the download
                            ' writes to a free path; the catch below moves it back if the download
                            ' left no file.
                            System.IO.File.Move(lRetFilename, BackupFileName)
                        End If
                        Try

                            If (myWebClient) Is Nothing Then
                                myWebClient = New System.Net.WebClient
                            End If
                            myWebClient.DownloadFile(str, lRetFilename)
                        Catch ex As Exception
                            xea.xeaLogger.reportApplicationError("Failed to copy MDG file " & str & " please check configuration file", "")
                            If BackupFileName <> "" AndAlso System.IO.File.Exists(lRetFilename) = False Then
                                System.IO.File.Move(BackupFileName, lRetFilename)
                            End If
                            Continue For
                        End Try


                    Else

                        'file based system
                        If System.IO.File.Exists(str) = False Then
                            ' A missing local source is logged and skipped, leaving any existing
                            ' installed copy in place and still activated further down.
                            xea.xeaLogger.reportApplicationError("Input file not found Filename: " & str, "")
                            Continue For

                        End If

                        If System.IO.File.Exists(lRetFilename) Then
                            Dim BackupFileName As String = directoryData & "Backup_" & String.Format("{0:yyyyMMdd_HHmmss}", DateTime.Now) & "_" & shortfile
                            BackupFileName = System.IO.Path.ChangeExtension(BackupFileName, ".bak")

                            Try

                                ' If a backup with this stamped name already exists, this throws
                                ' IOException, and the overwrite on the next line is skipped, so
                                ' the installed file stays as it was.
                                System.IO.File.Copy(lRetFilename, BackupFileName)
                                System.IO.File.Copy(str, lRetFilename, True)
                            Catch err As IOException

                                xea.xeaLogger.reportException("Backup file with same name exists - not updated", "")
                            End Try

                        Else
                            Try
                                System.IO.File.Copy(str, lRetFilename, True)
                            Catch err As IOException

                                xea.xeaLogger.reportException("Backup file with same name exists - not updated", "")

                            End Try
                        End If
                    End If

                    ' Activation runs whenever a local copy exists, including an older copy kept
                    ' after a failed local copy.
                    If System.IO.File.Exists(lRetFilename) Then

                        Dim mdginfo As VelriNex.MDG.MDGDescriptions = VelriNex.MDG.MDGInformation.ReadMDGFile(lRetFilename)
                        ' Uses the repository stored by the constructor; the ID comes from the
                        ' installed file, not from the configuration line.
                        Dim bActivateTechnology As Boolean = eaFormslibrary.EFCP.eaf_Repository.ActivateTechnology(mdginfo.MDGid)
                        Dim isEnabled = eaFormslibrary.EFCP.eaf_Repository.IsTechnologyEnabled(mdginfo.MDGid)
                        If isEnabled Then
                            xea.xeaLogger.write("Configuration file - MDG file enabled " & lRetFilename, xea.xeaLogger.XEALogLevel.Info, "")
                        End If
                    End If
                Next


            End If

        Catch ex As FileNotFoundException
            ' A FileNotFoundException from any step lands here and stops the remaining MDG
            ' entries.
            xea.xeaLogger.write("File not found, Filename:" & ex.FileName, xea.xeaLogger.XEALogLevel.Info, "")
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try

    End Sub
    ''' <summary>
    ''' Only "true" in any letter case gives True. Surrounding spaces, "1", "yes" or an empty string
    ''' give False, and a Nothing value is caught and also gives False.
    ''' </summary>
    Private Function settingValueFormattedBoolean(pValue As String) As Boolean
        Try
            pValue = pValue.ToLower
            If pValue = "true" Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return False
    End Function
#Region "User Settings Processing"
#Region "Constants and properties"
    ''' <summary>
    ''' Setting names are matched against these after lowercasing, so they must stay lowercase.
    ''' </summary>
    Private Const cSettingTrace As String = "trace"
    Private Const cSettingLog As String = "log"
    Private Const cSettingGeneric As String = "generic"
    Private Const cSettingConfigFile As String = "configfile"
    Private Const cSettingComposite As String = "composite"
    Private Const cSettingRTF As String = "rtftv"
    Private Const cSettingAutoFD As String = "autofd"
    Private Const cSettingTab As String = "tab"
    Private Const cSettingToolTips As String = "tooltips"
    Private Const cSettingEnabled As String = "enabled" ' Boolean value - enables all element, connector, attribute and method interception

#End Region
    ''' <summary>
    ''' Each entry is "name:value". Known names set My.Settings, logger flags or generator flags,
    ''' and unknown names are ignored. My.Settings.Save runs after every entry, including entries
    ''' without a colon.
    ''' </summary>
    Friend Sub UpdateUserSettings()
        Try
            If UserSettings.Count > 0 Then

                For Each str As String In UserSettings

                    Dim settingName As String = ""
                    Dim settingValue As String = ""
                    str = str.Trim

                    ' InStr is 1-based and finds the first colon. For "configfile:C:\a.txt" it
                    ' returns 11, giving name "configfile" and value "C:\a.txt", so later colons
                    ' stay in the value.
                    Dim esplit As Integer = InStr(str, ":")
                    If esplit > 0 Then
                        settingName = Strings.Left(str, esplit - 1)
                        settingValue = Strings.Right(str, str.Length - esplit)

                        ' Only the name is lowercased and neither part is trimmed, so "log: true"
                        ' yields " true", which the boolean helper turns into False.
                        settingName = settingName.ToLower
                        Select Case settingName
                            Case cSettingEnabled

                                ' An empty value leaves these settings unchanged, whereas log,
                                ' rtftv and trace below have no such check and are switched off by
                                ' an empty value.
                                If settingValue <> "" Then
                                    My.Settings.InterceptAttributes = settingValueFormattedBoolean(settingValue)
                                    My.Settings.InterceptConnectors = settingValueFormattedBoolean(settingValue)
                                    My.Settings.InterceptElements = settingValueFormattedBoolean(settingValue)
                                    My.Settings.InterceptMethods = settingValueFormattedBoolean(settingValue)
                                End If
                            Case cSettingAutoFD

                                If settingValue <> "" Then
                                    My.Settings.Autoload = settingValueFormattedBoolean(settingValue)
                                    xea.xeaLogger.write("Setting autoload set: " & My.Settings.Autoload, xea.xeaLogger.XEALogLevel.Info, "")
                                End If
                            Case cSettingComposite

                                If settingValue <> "" Then
                                    My.Settings.InterceptComposites = settingValueFormattedBoolean(settingValue)
                                    xea.xeaLogger.write("Setting intercept composites set: " & My.Settings.InterceptComposites, xea.xeaLogger.XEALogLevel.Info, "")
                                End If
                            Case cSettingConfigFile
                                If settingValue <> "" Then
                                    ' The path is stored after environment expansion but without
                                    ' removing quotes.
                                    My.Settings.ConfigurationFile = replaceEnvironment(settingValue)
                                    xea.xeaLogger.write("Setting configuration file set: " & My.Settings.ConfigurationFile, xea.xeaLogger.XEALogLevel.Info, "")
                                End If

                            Case cSettingGeneric

                                If settingValue <> "" Then
                                    My.Settings.EnableGeneric = settingValueFormattedBoolean(settingValue)
                                    xea.xeaLogger.write("Setting enable generic eaforms set: " & My.Settings.EnableGeneric, xea.xeaLogger.XEALogLevel.Info, "")
                                End If
                            Case cSettingLog
                                xea.xeaLogger.LogFileOn = settingValueFormattedBoolean(settingValue)

                            Case cSettingTab

                                If settingValue <> "" Then
                                    My.Settings.TabAsDefaultPresentation = settingValueFormattedBoolean(settingValue)
                                    xea.xeaLogger.write("Setting TabAsDefault set: " & My.Settings.TabAsDefaultPresentation, xea.xeaLogger.XEALogLevel.Info, "")
                                End If
                            Case cSettingToolTips

                                If settingValue <> "" Then
                                    My.Settings.EnableToolTips = settingValueFormattedBoolean(settingValue)
                                    xea.xeaLogger.write("Setting EnableToolTips set: " & My.Settings.EnableToolTips, xea.xeaLogger.XEALogLevel.Info, "")
                                End If
                            Case cSettingRTF
                                eaFormsGenerator.FG_Support.TaggedValueAsRTF = settingValueFormattedBoolean(settingValue)

                            Case cSettingTrace
                                xea.xeaLogger.TracingOn = settingValueFormattedBoolean(settingValue)
                        End Select
                    End If
                    ' The save sits inside the loop, so settings applied before a later failing
                    ' entry are already persisted.
                    My.Settings.Save()
                Next

            End If

        Catch ex As FileNotFoundException
            xea.xeaLogger.write("File not found, Filename:" & ex.FileName, xea.xeaLogger.XEALogLevel.Info, "")
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub

    ''' <summary>
    ''' Expands only a variable at the very start. "%APPDATA%\x" becomes the variable's value
    ''' followed by "\x". An unset variable contributes nothing, leaving "\x". "%%x" becomes "x".
    ''' Without a closing "%", the trimmed input is returned unchanged.
    ''' </summary>
    Private Function replaceEnvironment(pName As String) As String
        Try
            pName = pName.Trim()
            Dim envName As String = ""
            If (Strings.Left(pName, 1) = "%") Then

                Dim env As String = Strings.Right(pName, pName.Length - 1)
                ' e is the position of the closing "%" within the text after the opening one; for
                ' "APPDATA%\x" it is 8, so the name takes 7 characters and the rest starts after
                ' it.
                Dim e As Integer = InStr(env, "%")
                If e > 0 Then
                    envName = Strings.Left(env, e - 1)
                    pName = Strings.Right(env, env.Length - e)
                    If envName <> "" Then
                        Dim envTemplate As String = System.Environment.GetEnvironmentVariable(envName)
                        pName = envTemplate & pName
                    End If
                End If
            End If
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
        Return pName
    End Function

#End Region
#Region "Form definition file handling"
    ''' <summary>
    ''' Copies or downloads the form definition file into the application data eaForms folder,
    ''' keeping a .bak copy of any file it replaces, and only on success points
    ''' eaFormslibrary.EFCP.RTFSFilename at the local copy. Every early exit leaves RTFSFilename
    ''' unchanged.
    ''' </summary>
    Friend Sub UpdateFD()
        Try
            If FDFileName <> "" Then
                ' The cleaned value is written back to the field, so a later UpdateLocalFD sees
                ' the already expanded path.
                FDFileName = FDFileName.Replace("""", "").Trim()
                FDFileName = replaceEnvironment(FDFileName)
                Dim apdata As String = System.Environment.GetFolderPath(
                                        Environment.SpecialFolder.ApplicationData)
                Dim directoryEAF As String = apdata & "\DorviBex\"
                Dim directoryData As String = apdata & "\DorviBex\eaForms\"
                If Not System.IO.Directory.Exists(directoryData) Then
                    System.IO.Directory.CreateDirectory(directoryData)
                End If

                ' A source ending in a separator has no file name, so processing stops before
                ' anything is touched.
                Dim filename = System.IO.Path.GetFileName(FDFileName)
                Dim lRetFilename As String = ""
                If filename <> "" Then
                    lRetFilename = directoryData & filename
                Else
                    xea.xeaLogger.write("Unable to process configuration file - filename", xea.xeaLogger.XEALogLevel.Info, "")
                    Exit Sub
                End If

                ' Get the form definition file and save it to the AppData - defined location

                If isWebAddress(FDFileName) Then
                    'download from remote location
                    Dim BackupFileName As String = ""
                    If System.IO.File.Exists(lRetFilename) Then
                        BackupFileName = directoryData & "Backup_" & String.Format("{0:yyyyMMdd_HHmmss}", DateTime.Now) & "_" & filename
                        BackupFileName = System.IO.Path.ChangeExtension(BackupFileName, ".bak")
                        ' Moves the current copy aside so the download writes to a free path.
                        System.IO.File.Move(lRetFilename, BackupFileName)
                    End If
                    Try
                        If (myWebClient) Is Nothing Then
                            myWebClient = New System.Net.WebClient
                        End If
                        ' The string overload is used here; both overloads write to lRetFilename.
                        myWebClient.DownloadFile(FDFileName, lRetFilename)
                    Catch ex As Exception
                        xea.xeaLogger.reportApplicationError("Failed to copy Form Definition file " & FDFileName & " please check configuration file", "")
                        ' Unlike UpdateMDGs, the backup is copied back rather than moved, so both
                        ' the .bak and the restored file remain.
                        If BackupFileName <> "" AndAlso System.IO.File.Exists(lRetFilename) = False Then
                            System.IO.File.Copy(BackupFileName, lRetFilename)
                        End If
                        ' Leaving here skips the RTFSFilename update, so the previously configured
                        ' file stays in use.
                        Exit Sub
                    End Try
                    ' Covers a download that completed without producing the target file; the
                    ' backup is copied back before RTFSFilename is set.
                    If System.IO.File.Exists(lRetFilename) = False Then
                        System.IO.File.Copy(BackupFileName, lRetFilename)
                    End If
                Else 'not a file downloaded from the web
                    'file based system
                    If System.IO.File.Exists(FDFileName) = False Then
                        xea.xeaLogger.reportApplicationError("Form Definition file not found - please check your configuration file is correct " & FDFileName, "")
                        Exit Sub

                    End If
                    If System.IO.File.Exists(lRetFilename) Then
                        Dim BackupFileName As String = directoryData & "Backup_" & String.Format("{0:yyyyMMdd_HHmmss}", DateTime.Now) & "_" & filename
                        BackupFileName = System.IO.Path.ChangeExtension(BackupFileName, ".bak")

                        ' If a backup with this second-stamped name already exists, this throws,
                        ' the general catch reports it, and neither the copy nor RTFSFilename is
                        ' updated.
                        System.IO.File.Copy(lRetFilename, BackupFileName)
                        System.IO.File.Copy(FDFileName, lRetFilename, True)

                    Else
                        ' No overwrite flag is needed, as the target was just checked to be
                        ' absent.
                        System.IO.File.Copy(FDFileName, lRetFilename)
                    End If
                End If
                ' Set only after the local copy is in place, so RTFSFilename always names the file
                ' in the eaForms folder, not the configured source.
                eaFormslibrary.EFCP.RTFSFilename = lRetFilename
                xea.xeaLogger.write("Configuration file information  - Form definition filename set to : " & lRetFilename, xea.xeaLogger.XEALogLevel.Info, "")
            End If
        Catch ex As FileNotFoundException
            xea.xeaLogger.write("File not found, Filename:" & ex.FileName, xea.xeaLogger.XEALogLevel.Info, "")
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
   
    ' Assumes that the file is already copied (to the appropriate place)
    Friend Sub UpdateLocalFD()
        Try
            ' Unlike UpdateFD, quotes are not stripped and nothing is copied; the configured path,
            ' after expansion, is used as it stands.
            If FDFileName <> "" Then

                FDFileName = replaceEnvironment(FDFileName)

                ' Points RTFSFilename straight at the configured location, so the file must
                ' already exist there for later readers.
                eaFormslibrary.EFCP.RTFSFilename = FDFileName
                xea.xeaLogger.write("Configuration file information  - Form definition filename set to : " & FDFileName, xea.xeaLogger.XEALogLevel.Info, "")
            End If
        Catch ex As FileNotFoundException
            xea.xeaLogger.write("File not found, Filename:" & ex.FileName, xea.xeaLogger.XEALogLevel.Info, "")
        Catch ex As Exception
            xea.xeaLogger.reportException(ex.ToString, "")
        End Try
    End Sub
#End Region

End Class
