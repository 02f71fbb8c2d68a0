Imports System.IO

''' <summary>
''' One run of the sender for one profile: loads the profile's settings into Config and gives the
''' folders of the run. A profile is a folder under the profiles folder with a settings file of
''' key=value lines; the desktop app reads and writes the same file.
''' </summary>
Public Class RunSession
    ' The program's data folder: the licence file and the profiles folder.
    Public Shared Root As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), GetType(RunSession).Assembly.GetName().Name)

    Public Profile As String
    ' The run's id, which also names the run's output folder.
    Public Id As String
    ' The profile's folder, ending in a separator: the log file and the templates.
    Public ProfileFolder As String
    ' The output folder, which holds one folder a run.
    Public OutputFolder As String
    ' The extra attachments added to every mail.
    Public AttachmentsFolder As String
    ' The licence folder, ending in a separator.
    Public 찢 As String = Root & Path.DirectorySeparatorChar

    Public Shared Function ProfilesFolder() As String
        Return Path.Combine(Root, "profiles")
    End Function

    Public Shared Function SettingsFile(profile As String) As String
        Return Path.Combine(ProfilesFolder(), profile, "settings.ini")
    End Function

    ''' <summary>Loads the profile's settings; False, with nothing loaded, for a profile that does not exist.</summary>
    Public Function Load(profile As String) As Boolean
        Dim plik As String = SettingsFile(profile)
        If profile.Trim().Length = 0 OrElse Not File.Exists(plik) Then Return False
        SetProfileFolders(profile)
        For Each ustawienie As KeyValuePair(Of String, String) In ReadSettings(plik)
            Config.Item(ustawienie.Key) = ustawienie.Value
        Next
        Return True
    End Function

    ''' <summary>Gives the session the profile's folders: its own (the log and the templates), the output and the attachments.</summary>
    Public Sub SetProfileFolders(profile As String)
        Me.Profile = profile
        ProfileFolder = Path.GetDirectoryName(SettingsFile(profile)) & Path.DirectorySeparatorChar
        OutputFolder = ProfileFolder & "output"
        AttachmentsFolder = ProfileFolder & "attachments"
    End Sub

    ''' <summary>The settings of a file of key=value lines; other lines are passed over.</summary>
    Public Shared Iterator Function ReadSettings(file As String) As IEnumerable(Of KeyValuePair(Of String, String))
        For Each linia As String In IO.File.ReadAllLines(file)
            Dim znak As Integer = linia.IndexOf("="c)
            If znak > 0 Then Yield New KeyValuePair(Of String, String)(linia.Substring(0, znak).Trim(), linia.Substring(znak + 1))
        Next
    End Function

    ''' <summary>Opens the run: gives it its id and makes the output folder.</summary>
    Public Sub Open()
        Id = DateTime.Now.ToString("yyyyMMddHHmmss")
        Directory.CreateDirectory(OutputFolder)
    End Sub

    ''' <summary>Makes the run's own output folder, where the documents are printed.</summary>
    Public Sub MakeRunFolder()
        Directory.CreateDirectory(OutputFolder & a.l.챙찐 & Id)
    End Sub

    ''' <summary>Closes the run: its output folder goes once its files have been sent, saved and copied.</summary>
    Public Sub Close()
        If OutputFolder IsNot Nothing AndAlso Directory.Exists(OutputFolder & a.l.챙찐 & Id) Then Directory.Delete(OutputFolder & a.l.챙찐 & Id, True)
    End Sub
End Class
