' Manages the folder layout of a settings root under the machine-wide application-data folder, a
' per-user local-data folder and a temp folder, and creates, lists, renames, deletes and exports
' the profile subfolders under its profiles folder. SetProfile must run before anything that reads
' the current-profile fields, because those fields stay Nothing until it finds an existing profile
' folder. CreateConfigPaths builds the root, shared and profiles folders, then hands off to
' AddProfile for the default profile. Several methods go through the shared
' VeltaZa.AppCore.Profiles instance rather than Me, so they read or change that instance's state.
' All paths are built by plain string concatenation, so each AppGlobals.Paths piece has to carry
' whatever separator it needs.
Namespace VeltaZa_Config
''' <summary>
''' The public fields below are the current-profile state. Only SetProfile assigns them, and callers
''' such as ExportProfile read them after calling it.
''' </summary>
Public Class ProfileFolders

    '📃 Current profile paths
    Public ProfileFolder As String
    ''' <summary>
    ''' Holds the profile folder plus AppGlobals.Paths.ProfileFile. This is the XML file that
    ''' GetProfiles parses for its detail columns.
    ''' </summary>
    Public ProfileSettingsFile As String
    Public ProfileCommandLineFile As String
    ''' <summary>
    ''' Also forms part of the path that RunLogPath and DeleteTempFolder build, so those members
    ''' depend on SetProfile having run first.
    ''' </summary>
    Public ProfileName As String
    Public ProfileKeysFolder As String

    '📁 Settings folder in Common App Data
    Dim settingsFolder As Object = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & AppGlobals.Paths.AppFolder

    '📁 Profiles folder inside the settings folder
    Dim profilesFolder As Object = settingsFolder & AppGlobals.Paths.ProfilesFolder

    '📁 TEMP folder
    Public TempFolder As Object = System.IO.Path.GetTempPath() & AppGlobals.Paths.TempFolder

    'Folders stored in app data
    '----------------------------------------------------------------------------------------------------------
    Dim localDataFolder As Object = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & AppGlobals.Paths.AppFolder
    ''' <summary>
    ''' Field initializers run in declaration order, so localDataFolder has to stay above this line
    ''' or the concatenation would see Nothing.
    ''' </summary>
    Public LocalDataPath As Object = localDataFolder & AppGlobals.Paths.LocalSubFolder

    '📃 Folder read from the profile's folder file
    Public GameFolder As String = Nothing

    ''' <summary>
    ''' Built from settingsFolder, which is initialized earlier in declaration order.
    ''' CreateConfigPaths creates this folder and secures it only when it does not exist yet.
    ''' </summary>
    Public SharedDataFolder As Object = settingsFolder & AppGlobals.Paths.SharedSubFolder

    '📁 Folder of the program's own log
    Public AppLogFolder As Object = settingsFolder

    '📃 The sender's run log of the current profile, shown in the log tab
    Public ReadOnly Property RunLogPath As String
        Get
            ' Takes the directory of the path that 찰.RunSession.SettingsFile returns for
            ' ProfileName and appends the separator and 찰.a.l.채찓. Its value therefore changes
            ' whenever SetProfile changes ProfileName.
            Return System.IO.Path.GetDirectoryName(찰.RunSession.SettingsFile(ProfileName)) & System.IO.Path.DirectorySeparatorChar & 찰.a.l.채찓
        End Get
    End Property

#Region "Get Directories"
    ''' <summary>
    ''' Makes the named profile current, but only if its folder already exists under profilesFolder.
    ''' For an unknown name nothing is assigned, so every field keeps the previous profile's values.
    ''' </summary>
    Public Sub SetProfile(ByVal name As String)

        ' With name "A", the checked folder is profilesFolder & PathSeparator & "A". The same
        ' string becomes ProfileFolder, and the keys folder, settings file and command-line file
        ' paths are derived from it by appending their suffixes.
        If My.Computer.FileSystem.DirectoryExists(profilesFolder & AppGlobals.Paths.PathSeparator & name) Then


            '📁 Profile folder
            ProfileFolder = profilesFolder & AppGlobals.Paths.PathSeparator & name

            '📁 Profile keys folder
            ProfileKeysFolder = ProfileFolder & AppGlobals.Paths.KeysFolder

            '📃 Profile settings file
            ProfileSettingsFile = ProfileFolder & AppGlobals.Paths.ProfileFile

            '📃 Profile command line file
            ProfileCommandLineFile = ProfileFolder & AppGlobals.Paths.CommandLineFile

            '📁 Profile name
            ProfileName = name

            '📃 Folder stored in the profile
            GameFolder = Nothing
            ' GameFolder is reset to Nothing just above. A profile without a folder file therefore
            ' never inherits the previous profile's value.
            If System.IO.File.Exists(VeltaZa.AppCore.Profiles.ProfileFolder & AppGlobals.Paths.GameFolderFile) Then
                ' This reads the path from AppCore.Profiles, not from this instance; if the file is
                ' missing GameFolder stays empty.
                GameFolder = System.IO.File.ReadAllText(VeltaZa.AppCore.Profiles.ProfileFolder & AppGlobals.Paths.GameFolderFile).Trim

            End If
        End If
    End Sub




#End Region


#Region "Export Profiles"

    ''' <summary>
    ''' The function has no declared return type, so it returns an Object holding a Boolean. It
    ''' returns False only when the admin check fails; every other path, including a caught
    ''' exception, reaches the final Return True.
    ''' </summary>
    Public Function ExportProfile(name As String)
        Try

            ' My.User.IsInRole checks the current Windows principal for the built-in
            ' Administrators role. On failure the user sees a message and nothing is exported.
            If Not My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator) Then
                MsgBox(AppGlobals.Texts.AdminRequired, MsgBoxStyle.Exclamation)
                Return False
            End If

            ' The order matters here: the shared instance is switched to this profile first, so
            ' that LoadSettings fills AppCore.Settings with this profile's values before the flags
            ' below are read.
            VeltaZa.AppCore.Profiles.SetProfile(name)
            VeltaZa.AppCore.Config.LoadSettings()

            ' Bl records whether the parameterised Export succeeded and selects the message shown
            ' to the user. It stays False only if that call returns False.
            Dim Bl As Boolean

            If VeltaZa.AppCore.Settings(AppGlobals.Paths.ExportEnabledKey) Then

                ' The single-argument Export runs here only when CheckExport approves. The
                ' parameterised export below runs either way.
                If ProfileExport.CheckExport(name) Then ProfileExport.Export(name)

                If VeltaZa.AppCore.Settings(AppGlobals.Paths.PublicCDLCEnabledKey) Then

                    ' The third argument depends on the client download setting. If
                    ' LocalClientDownloadKey equals DefaultClientDownload, the mirror directory is
                    ' passed; for any other value, the local directory is passed.
                    Bl = ProfileExport.Export(name,
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.LocalClientDownloadKey),
                               If(VeltaZa.AppCore.Settings(AppGlobals.Paths.LocalClientDownloadKey) = AppGlobals.Paths.DefaultClientDownload, VeltaZa.AppCore.Settings(AppGlobals.Paths.MirrorDirectoryKey), VeltaZa.AppCore.Settings(AppGlobals.Paths.LocalDirectoryKey)),
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.CDLCListKey),
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.PublicClientDownloadKey),
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.PublicCDLCFolderKey),
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.PublicCDLCFileIDFolderKey))

                Else

                    ' Same call as above, but with Nothing for the public folder and file-ID
                    ' folder, because the public CDLC option is off.
                    Bl = ProfileExport.Export(name,
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.LocalClientDownloadKey),
                               If(VeltaZa.AppCore.Settings(AppGlobals.Paths.LocalClientDownloadKey) = AppGlobals.Paths.DefaultClientDownload, VeltaZa.AppCore.Settings(AppGlobals.Paths.MirrorDirectoryKey), VeltaZa.AppCore.Settings(AppGlobals.Paths.LocalDirectoryKey)),
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.CDLCListKey),
                               VeltaZa.AppCore.Settings(AppGlobals.Paths.PublicClientDownloadKey),
                               Nothing,
                               Nothing)

                End If
            Else
                ' When exporting is disabled in settings, only the plain Export(name) runs, and
                ' its result is ignored: Bl is forced to True, so the success message always
                ' follows.
                ProfileExport.Export(name)
                Bl = True
            End If

            If Bl Then
                MsgBox(AppGlobals.Texts.ExportDone, MsgBoxStyle.Information)
            Else
                MsgBox(AppGlobals.Texts.ExportFailed, MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            ' Any exception from loading settings or exporting is shown to the user and logged
            ' with its message. Execution then continues to Return True.
            MsgBox(AppGlobals.Texts.ExportError & ex.Message, MsgBoxStyle.Exclamation)
            VeltaZa.AppCore.WriteLog(AppGlobals.Texts.ExportErrorLog & ex.Message)
        End Try

        Return True

    End Function

#End Region

    Public Function DeleteTempFolder()

        ' On Error Resume Next skips any failing statement. A delete that fails because files are
        ' locked or access is denied is silently ignored, and the function still returns True.
        On Error Resume Next

        'Delete Temp Folder
        If System.IO.Directory.Exists(TempFolder & AppGlobals.Paths.PathSeparator & ProfileName) Then
            ' The recursive delete removes the current profile's subfolder of TempFolder together
            ' with everything inside it.
            System.IO.Directory.Delete(TempFolder & AppGlobals.Paths.PathSeparator & ProfileName, True)
        End If

        Return True
    End Function


    'CheckWriteAccess
    '----------------------------------------------------------------------------------------------------------
    Private Function HasWriteAccess(path As String) As Boolean
        Try
            ' A buffer size of 1 and DeleteOnClose make the probe file vanish as soon as the Using
            ' block disposes it, so a successful check leaves nothing behind. Any exception, such
            ' as missing folder or access denied, yields False.
            Using _FileStream As System.IO.FileStream = System.IO.File.Create(System.IO.Path.Combine(path, System.IO.Path.GetRandomFileName()), 1, System.IO.FileOptions.DeleteOnClose)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    'Returns TRUE if the file can be opened exclusively
    '*****************************************************************************************
    Private Function CanOpenExclusive(fileName As String)

        Try
            ' The first open only proves the file exists and can be read. It raises an exception
            ' for a missing file before the exclusive attempt is made.
            Using _Stream As New System.IO.StreamReader(fileName)
                _Stream.Close()
            End Using

            ' Read-write access with FileShare.None fails if any other handle has the file open,
            ' or if the file cannot be written. Either case is caught and turned into False.
            Using _Stream As System.IO.FileStream = System.IO.File.Open(fileName,
                                                                         System.IO.FileMode.Open,
                                                                         System.IO.FileAccess.ReadWrite,
                                                                         System.IO.FileShare.None)
                _Stream.Close()
                Return True
            End Using

        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "Add Folders"

    ''' <summary>
    ''' Builds a new profile only when its folder is absent; for an existing name it does nothing.
    ''' Any exception leads to a message and a log entry, and whatever folders or files were created
    ''' before the failure stay on disk.
    ''' </summary>
    Public Sub AddProfile(name As String)

        Try

            If Not My.Computer.FileSystem.DirectoryExists(profilesFolder & AppGlobals.Paths.PathSeparator & name) Then


                '📁 Create Profile Folder
                System.IO.Directory.CreateDirectory(profilesFolder & AppGlobals.Paths.PathSeparator & name)

                '🗃 Secure the profile folder
                VeltaZa.AppCore.SecureFolder(profilesFolder & AppGlobals.Paths.PathSeparator & name)

                '📁 Create Profile Data Folder
                System.IO.Directory.CreateDirectory(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.DataFolder)

                '📁 Create Profile Keys Folder
                System.IO.Directory.CreateDirectory(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.KeysFolder)

                '📁 Create Profile Files
                System.IO.File.Create(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.ProfileFile).Dispose()
                ' File.Create returns an open stream, so Dispose is needed to release the handle
                ' before the writer below reopens the file.
                System.IO.File.Create(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.CommandLineFile).Dispose()

                ' Passing False for append truncates the empty file, so the header becomes its
                ' only line before InitializeProfile reads it.
                Dim Wr = My.Computer.FileSystem.OpenTextFileWriter(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.ProfileFile,
                                                         False)

                'Write the profile file header
                Wr.WriteLine(AppGlobals.Texts.ProfileFileHeader)
                'Close file variable
                Wr.Close()

                'Set ProfileInfo
                VeltaZa.AppCore.Config.InitializeProfile(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.ProfileFile)

                'Copy from Installpath to Profiles Directory
                '-------------------------------------------------------------------------------------------------
                Dim _Path As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)
                ' CodeBase is a file URI. Taking its directory and then Uri.LocalPath turns it
                ' into an ordinary local path for the install folder, which is the source of the
                ' copies below.
                _Path = New Uri(_Path).LocalPath

                '📁 Copy data folder -> profile data folder
                My.Computer.FileSystem.CopyDirectory(_Path & AppGlobals.Paths.DataFolder, profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.DataFolder, True)

                '📃 Copy profile file -> profile folder
                My.Computer.FileSystem.CopyFile(_Path & AppGlobals.Paths.ProfileFile, profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.ProfileFile, True)

            End If

        Catch ex As Exception
            ' The profile name is appended to the user message, while the exception text goes only
            ' to the log.
            MsgBox(AppGlobals.Texts.CreateProfileError & name, MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog(AppGlobals.Texts.CreateProfileErrorLog)
            VeltaZa.AppCore.WriteLog(ex.Message)
        End Try
    End Sub

#End Region

#Region "Delete Profiles"

    'Delete Profile Folder
    '----------------------------------------------------------------------------------------------------------
    Public Function DeleteProfile(name As String) As Boolean
        Try
            ' Passing True deletes the profile folder recursively, including its data and keys
            ' folders. Any failure, such as a locked file or a missing folder, is reported and
            ' returns False.
            System.IO.Directory.Delete(profilesFolder & AppGlobals.Paths.PathSeparator & name, True)
        Catch
            MsgBox(AppGlobals.Texts.DeleteProfileError, MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog(AppGlobals.Texts.DeleteProfileErrorLog & name)
            Return False
        End Try
        Return True
    End Function

#End Region

#Region "Rename Profiles"

    'Rename Profile Directory
    '----------------------------------------------------------------------------------------------------------
    Public Function RenameProfile(oldName As String, newName As String) As Boolean

        Try
            ' Directory.Move throws if the old folder is missing or the new name already exists.
            ' Either case is reported and returns False, and the folder stays unchanged.
            System.IO.Directory.Move(profilesFolder & AppGlobals.Paths.PathSeparator & oldName, profilesFolder & AppGlobals.Paths.PathSeparator & newName)
        Catch
            MsgBox(AppGlobals.Texts.RenameProfileError, MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog(AppGlobals.Texts.RenameProfileErrorLog & oldName)
            Return False
        End Try

        Return True
    End Function

#End Region


    'Check Profile Configuration File
    '----------------------------------------------------------------------------------------------------------
    Public Function ProfileFileExists(name As String)
        ' Only checks that the profile file is present. It says nothing about whether its contents
        ' parse; GetProfiles is where that matters.
        If System.IO.File.Exists(profilesFolder & AppGlobals.Paths.PathSeparator & name & AppGlobals.Paths.ProfileFile) Then
            Return True
        Else
            Return False
        End If
    End Function

#Region "Get Profile List"

    'Get Profile Dirs as list
    '----------------------------------------------------------------------------------------------------------
    Public Function GetProfiles(Optional withDetails As Boolean = False)

        ' Because errors resume at the next statement, one unreadable profile does not stop the
        ' listing. If doc.Load fails, the later node lookups throw and are skipped, so that
        ' folder's row is still added but only its name column is filled.
        On Error Resume Next

        ' The return type differs by argument. With details, the function returns a DataTable with
        ' name, path, basic and network columns; without details, it returns a List(Of String) of
        ' folder names. Callers must cast accordingly.
        If withDetails Then

            Dim ProfileListInfo As New System.Data.DataTable
            ProfileListInfo.Columns.Add(AppGlobals.Paths.NameColumn)
            ProfileListInfo.Columns.Add(AppGlobals.Paths.PathsColumn)
            ProfileListInfo.Columns.Add(AppGlobals.Paths.BasicColumn)
            ProfileListInfo.Columns.Add(AppGlobals.Paths.NetworkColumn)


            For Each _Dir As String In System.IO.Directory.GetDirectories(profilesFolder)
                Dim di As New IO.DirectoryInfo(_Dir)


                Dim doc As New System.Xml.XmlDocument
                ' Setting XmlResolver to Nothing stops the document from fetching external DTDs or
                ' entities while loading.
                doc.XmlResolver = Nothing
                doc.Load(_Dir & AppGlobals.Paths.ProfileFile)

                'Profile Settings
                Dim _Paths = doc.DocumentElement.SelectSingleNode(AppGlobals.Paths.PathsColumn)

                'Basic Settings
                Dim _BasicSettings = doc.DocumentElement.SelectSingleNode(AppGlobals.Paths.BasicSettingsNode)

                'NetworkSettings
                Dim _NetworkSettings = doc.DocumentElement.SelectSingleNode(AppGlobals.Paths.NetworkSettingsNode)

                Dim newrow As DataRow = ProfileListInfo.NewRow
                newrow(AppGlobals.Paths.NameColumn) = di.Name.ToString
                newrow(AppGlobals.Paths.PathsColumn) = _Paths.SelectSingleNode(AppGlobals.Paths.PathNode).InnerText.ToString
                ' CBool accepts text such as "True" or "False". Any other text throws, and under
                ' Resume Next that cell is simply left empty.
                newrow(AppGlobals.Paths.BasicColumn) = CBool(_BasicSettings.SelectSingleNode(AppGlobals.Paths.BasicFlagNode).InnerText)
                newrow(AppGlobals.Paths.NetworkColumn) = CBool(_NetworkSettings.SelectSingleNode(AppGlobals.Paths.NetworkFlagNode).InnerText)

                ProfileListInfo.Rows.Add(newrow)

            Next

            Return ProfileListInfo

        Else
            Dim ProfileList As New List(Of String)

            ' Each immediate subfolder of profilesFolder counts as a profile by its folder name,
            ' whether or not it holds a profile file.
            For Each profileDir As String In System.IO.Directory.GetDirectories(profilesFolder)
                Dim di As New IO.DirectoryInfo(profileDir)
                ProfileList.Add(di.Name)

            Next

            Return ProfileList
        End If

    End Function

#End Region

#Region "Make Directories & Create Paths"

    'Create Config Paths
    '----------------------------------------------------------------------------------------------------------
    Public Sub CreateConfigPaths()

        'Create the main config folder if it don't exist
        Try

            ' Each folder is created only if missing. CreateDirectory would also build a missing
            ' settingsFolder as a parent of the later folders, but the explicit order keeps each
            ' step separate.
            If Not My.Computer.FileSystem.DirectoryExists(settingsFolder) Then
                System.IO.Directory.CreateDirectory(settingsFolder)

            End If

            If Not My.Computer.FileSystem.DirectoryExists(SharedDataFolder) Then
                System.IO.Directory.CreateDirectory(SharedDataFolder)

                ' The folder is secured only on first creation. An existing shared folder keeps
                ' whatever permissions it already has.
                VeltaZa.AppCore.SecureFolder(SharedDataFolder)
            End If

            If Not My.Computer.FileSystem.DirectoryExists(profilesFolder) Then

                System.IO.Directory.CreateDirectory(profilesFolder)

            End If

            '-----------------------------------------------------------------------------------
            VeltaZa.AppCore.Profiles.AddProfile(AppGlobals.Paths.DefaultProfileName) 'Profile Default

        Catch ex As Exception
            ' Any failure, including one inside the default profile's creation that AddProfile
            ' does not catch itself, is reported and logged without the exception text.
            MsgBox(AppGlobals.Texts.CreateConfigError, MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog(AppGlobals.Texts.CreateConfigErrorLog)
        End Try
    End Sub


#End Region

    'Create Local App Data Path
    '----------------------------------------------------------------------------------------------------------
    Public Sub CreateLocalAppDataPath()

        Try

            ' Only the base local-data folder is created here. The LocalDataPath subfolder below
            ' it is not created by this method.
            If Not My.Computer.FileSystem.DirectoryExists(localDataFolder) Then
                System.IO.Directory.CreateDirectory(localDataFolder)

            End If
        Catch ex As Exception
            MsgBox(AppGlobals.Texts.CreateLocalDataError, MsgBoxStyle.Critical)
            VeltaZa.AppCore.WriteLog(AppGlobals.Texts.CreateLocalDataErrorLog)
        End Try
    End Sub

End Class
End Namespace
