Imports System.IO

Namespace VeltaZa
''' <summary>
''' The profile's settings store: AppCore.Settings holds the settings of the current profile, read from and
''' written to the profile's settings file, the same file of key=value lines that the sender's
''' Session loads. The connection strings are the sender's DBConnect.
''' </summary>
Public Class SettingsStore

    ''' <summary>Writes every setting of AppCore.Settings to the current profile's settings file.</summary>
    Public Function Save(ByVal reload As Boolean) As Object
        Dim file As String = 찰.RunSession.SettingsFile(AppCore.Profiles.ProfileName)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllLines(file, AppCore.Settings.Select(Function(p) p.Key & "=" & p.Value))
        If reload Then LoadSettings()
        Return True
    End Function

    ''' <summary>
    ''' Reads the default settings that ship beside the program, then the current profile's own
    ''' into AppCore.Settings, and the profile into the sender's settings for DBConnect, defaults included,
    ''' and its folders into the sender's Session, so that the sender's classes log into its run log.
    ''' </summary>
    Public Function LoadSettings() As Object
        AppCore.Settings.Clear()
        Read(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "defaults.ini"))
        Dim file As String = 찰.RunSession.SettingsFile(AppCore.Profiles.ProfileName)
        Dim loaded As Boolean = IO.File.Exists(file)
        If loaded Then Read(file)
        For Each setting As KeyValuePair(Of String, String) In AppCore.Settings
            찰.Glowny.Config.Item(setting.Key) = setting.Value
        Next
        찰.Glowny.Session.SetProfileFolders(AppCore.Profiles.ProfileName)
        Directory.CreateDirectory(찰.Glowny.Session.ProfileFolder)
        Return loaded
    End Function

    Private Sub Read(ByVal file As String)
        If Not IO.File.Exists(file) Then Return
        For Each setting As KeyValuePair(Of String, String) In 찰.RunSession.ReadSettings(file)
            AppCore.Settings(setting.Key) = setting.Value
        Next
    End Sub

    ''' <summary>A new profile starts with the settings of the current one, written to its profile file.</summary>
    Public Function InitializeProfile(ByVal file As String) As Object
        IO.File.AppendAllLines(file, AppCore.Settings.Select(Function(p) p.Key & "=" & p.Value))
        Return True
    End Function
End Class

''' <summary>Writes one setting of a profile to its settings file.</summary>
Public Class IniFile
    Public Shared Function Write(ByVal profile As String, ByVal key As String, ByVal value As Object, ByVal section As String) As Object
        Dim file As String = 찰.RunSession.SettingsFile(profile)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim lines As List(Of String) = If(IO.File.Exists(file), IO.File.ReadAllLines(file).ToList(), New List(Of String))
        lines.RemoveAll(Function(l) l.StartsWith(key & "="))
        lines.Add(key & "=" & CStr(value))
        IO.File.WriteAllLines(file, lines)
        Return True
    End Function
End Class
End Namespace
