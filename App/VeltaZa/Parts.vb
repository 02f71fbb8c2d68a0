Namespace VeltaZa
''' <summary>Held by module AppCore; nothing in the program calls a member of it.</summary>
Public Class 쬺
End Class

''' <summary>Held by module AppCore; nothing in the program calls a member of it.</summary>
Public Class 쮳
End Class

''' <summary>Checks the database after the mails are read: AppCore.IsConnected tells whether it can be reached.</summary>
Public Module DBM
    Public Sub CheckWebDB()
        Try
            Using connection As New SqlClient.SqlConnection(찰.DBConnect.GetConnectString())
                connection.Open()
            End Using
            AppCore.IsConnected = True
        Catch ex As Exception
            AppCore.IsConnected = False
        End Try
    End Sub
End Module

''' <summary>The issue report that was sent: its title and description.</summary>
Public Class SentIssueReportForm
    Inherits Form
    Private ReadOnly title As New TextBox With {.Dock = DockStyle.Top, .ReadOnly = True}
    Private ReadOnly description As New TextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .Multiline = True}

    Public Sub New()
        Controls.Add(description)
        Controls.Add(title)
    End Sub

    Public Function TitleBox() As TextBox
        Return title
    End Function

    Public Function DescriptionBox() As TextBox
        Return description
    End Function
End Class

''' <summary>Shown after a switch to a profile, where the settings ask for it: the profile's name.</summary>
Public Class ProfileSwitchedForm
    Inherits Form
    Public ProfileName As String

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Text = ProfileName
    End Sub
End Class
End Namespace

Namespace VeltaZa
''' <summary>A column of the document grid, as the column chooser lists it.</summary>
Public Interface IColumn
    ReadOnly Property Id As Integer
    ReadOnly Property Name As String
End Interface

Public Class Column
    Implements IColumn
    Public ReadOnly Property Id As Integer Implements IColumn.Id
    Public ReadOnly Property Name As String Implements IColumn.Name

    Public Sub New(id As Integer, name As String)
        Me.Id = id
        Me.Name = name
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace

Namespace VeltaZa_Config
''' <summary>Exports a profile: a copy of its folder in the folder given.</summary>
Public Module ProfileExport
    Public Function CheckExport(name As String) As Boolean
        VeltaZa.AppCore.Profiles.SetProfile(name)
        Return System.IO.Directory.Exists(VeltaZa.AppCore.Profiles.ProfileFolder)
    End Function

    Public Function Export(name As String, Optional target As String = Nothing, Optional folder As String = Nothing, Optional list As String = Nothing,
                           Optional publicTarget As String = Nothing, Optional publicFolder As String = Nothing, Optional publicIdFolder As String = Nothing) As Boolean
        If target Is Nothing OrElse Not CheckExport(name) Then Return False
        My.Computer.FileSystem.CopyDirectory(VeltaZa.AppCore.Profiles.ProfileFolder, System.IO.Path.Combine(target, name), True)
        Return True
    End Function
End Module
End Namespace
