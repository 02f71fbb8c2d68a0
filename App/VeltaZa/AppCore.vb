Imports System.Data.SqlClient
Imports System.ComponentModel

Namespace VeltaZa
''' <summary>
''' Shared state lives in the module's fields. The loader functions clear and refill the paired
''' dictionaries, IsConnected decides whether most database calls run at all, and Profiles gives
''' WriteLog and TrimLog the folder of the log file.
''' </summary>
Module AppCore

    ''' <summary>
    ''' Win32 FindWindow returns IntPtr.Zero when no top-level window matches. Because SetLastError
    ''' is set, a caller can read the error through Marshal.GetLastWin32Error afterwards.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="FindWindow", SetLastError:=True)>
    Public Function FindWindow(
         className As String, windowName As String) As IntPtr
    End Function

    ''' <summary>
    ''' The Boolean that Win32 EnableWindow returns tells whether the window was disabled before the
    ''' call. It does not tell whether the call worked.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="EnableWindow")>
    Public Function EnableWindow(
        hWnd As IntPtr, enable As Boolean) As Boolean
    End Function

    ''' <summary>
    ''' nCmdShow takes a Win32 show command. The result tells whether the window was visible before
    ''' the call.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="ShowWindow")>
    Public Function ShowWindow(
        hWnd As IntPtr, nCmdShow As Integer) As Boolean
    End Function

    'Dictionaries
    Public DatabaseDisplayNames As Dictionary(Of String, String) = New Dictionary(Of String, String)
    ''' <summary>
    ''' GetDatabaseList fills this pair together: DatabaseDisplayNames maps a database name to the
    ''' text shown for it, and DatabasesByDisplayName maps that text back. Both are cleared at the
    ''' start of each listing, so two databases with the same display text cannot both be added.
    ''' </summary>
    Public DatabasesByDisplayName As Dictionary(Of String, String) = New Dictionary(Of String, String)

    ''' <summary>
    ''' 쮥 clears this pair, seeds key 0 in one and the matching text in the other, then adds each
    ''' row both ways. FillTemplate reads 쮤쭐 by integer id, so an id missing here makes the template
    ''' fill throw.
    ''' </summary>
    Public 쮤쭐 As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Public 쮤쭥 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

    ''' <summary>
    ''' 쭙 clears this pair and refills it from the same rows it returns, id to text and text to id,
    ''' with no seeded entry.
    ''' </summary>
    Public 쮤쭄 As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Public 쮤쭔 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

    ''' <summary>
    ''' 쮭 clears and refills this pair the same way 쭙 does.
    ''' </summary>
    Public 쮤쭍 As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Public 쮤쭵 As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)

    ''' <summary>
    ''' Values are kept as strings and callers convert them where they use them, as CBool does in
    ''' GetColumnWidths and SetColumnWidths. A missing key there throws KeyNotFoundException, and a
    ''' value CBool can't read throws InvalidCastException.
    ''' </summary>
    Public Settings As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Public 쮤쬻 As 쬺 = New 쬺
    ''' <summary>
    ''' Profiles.AppLogFolder is the folder of the log file that WriteLog appends to and TrimLog
    ''' shortens. Profiles.ProfileName goes into the line that GetBasicInfo logs.
    ''' </summary>
    Public Profiles As VeltaZa_Config.ProfileFolders = New VeltaZa_Config.ProfileFolders
    Public Config As SettingsStore = New SettingsStore
    Public DocumentStore As DB = New DB
    Public 쮤쭮 As 쮳 = New 쮳
    Public EmailValidator As 찰.MailValidator = New 찰.MailValidator
    Public 쮤쭜 As 찰.쯾 = New 찰.쯾

    'Lists
    Public TranslatableCodes As List(Of String) = New List(Of String) From {
                                a.u.쮣쮰(), a.u.쮣쮂(), a.u.쮣쭛(), a.u.쮣쭨(), a.u.쮣쮩(), a.u.쮣쮃(), a.u.쮣쭧(), a.u.쮣쭼(), a.u.쬹쮠()}
    ''' <summary>
    ''' GetSelectedColumnIds and SetSelectedColumnIds walk this list, so every column in it must
    ''' also be present in the selection wrapper they are given.
    ''' </summary>
    Public DocumentGridColumns As List(Of IColumn) = New List(Of IColumn)

    ''' <summary>
    ''' Starts True. GetConnectionStatus and GetDatabaseList set it True before connecting and set
    ''' it False only when Open returns without an open state. The list loaders, GetRulesTable and 쭇
    ''' return early when it is False.
    ''' </summary>
    Public IsConnected As Boolean = True
    ''' <summary>
    ''' Assembly.CodeBase is a URI string, so this folder is derived from that URI form rather than
    ''' from a plain file path.
    ''' </summary>
    Public CodeBaseFolder As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().CodeBase)

#Region "Common database operations"

    ''' <summary>
    ''' Posts a form-encoded report and then shows the sent-report dialog with the title and
    ''' description, whether or not the post worked. The function returns True in every case.
    ''' </summary>
    Public Function SendIssueReport(ByVal title As String, ByVal description As String)
        ' The empty Catch swallows any failure in building, sending or reading the request,
        ' including the one-second timeout, so the dialog below still opens.
        Try

            Dim request As System.Net.HttpWebRequest
            request = System.Net.WebRequest.Create(a.u.쭹쭡())

            Dim postData As String
            ' Each value is URL-encoded and placed after a fixed key. Title and description travel
            ' in one field, joined by a fixed separator. The OS field ends with one of two fixed
            ' texts, chosen by Is64BitOperatingSystem.
            postData = a.u.쭹쮣() & GetVersion() _
                            & a.u.쭹쮤() & System.Web.HttpUtility.UrlEncode(쮤쭜.창) _
                            & a.u.쭹쮠() & System.Web.HttpUtility.UrlEncode(title & a.u.쭹쬹() & description) _
                            & a.u.쭹쮥() & System.Web.HttpUtility.UrlEncode(System.Environment.OSVersion.VersionString & a.u.쭹쭙() & If(System.Environment.Is64BitOperatingSystem, a.u.쭹쮭(), a.u.쭹쭹()))

            ' ContentLength must equal the UTF-8 byte count, not the string length, so the bytes
            ' are computed before that header is set.
            Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(postData)

            ' Timeout is in milliseconds. A server slower than one second causes a WebException,
            ' which the empty Catch hides.
            request.Timeout = 1000
            request.UserAgent = a.u.쭹쭪()
            request.Method = a.u.쮠쭨()
            request.ContentType = a.u.쮠쮩()
            request.ContentLength = bytes.Length
            Dim requestStream = request.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
            requestStream.Close()
            ' The response body is read to the end and discarded. Only getting this far without an
            ' exception matters.
            Dim response As System.Net.HttpWebResponse = request.GetResponse()
            Dim stream As System.IO.Stream = response.GetResponseStream()
            Dim sr As System.IO.StreamReader = New System.IO.StreamReader(stream)
            sr.ReadToEnd()
        Catch
        End Try

        Dim dialog As New SentIssueReportForm
        dialog.TitleBox().Text = title
        dialog.DescriptionBox().Text = description
        dialog.ShowDialog()
        Return True
    End Function

    ''' <summary>
    ''' Grants Modify to the built-in Users group and full control to Administrators, CREATOR OWNER
    ''' and SYSTEM, each inherited by subfolders and files. The function returns False on both
    ''' paths, and a failure shows its message in a box.
    ''' </summary>
    Public Function SecureFolder(ByVal path As String)
        Try
            Dim directory As New System.IO.DirectoryInfo(path)
            Dim directorySecurity As System.Security.AccessControl.DirectorySecurity = directory.GetAccessControl()

            ' The four accounts are built from well-known SID types, so the rules do not depend on
            ' the language of the group names on the machine.
            Dim usersAccount As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.BuiltinUsersSid, Nothing)
            Dim administratorsAccount As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.BuiltinAdministratorsSid, Nothing)
            Dim creatorOwnerAccount As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.CreatorOwnerSid, Nothing)
            Dim systemAccount As System.Security.Principal.SecurityIdentifier = New System.Security.Principal.SecurityIdentifier(System.Security.Principal.WellKnownSidType.LocalSystemSid, Nothing)

            Dim userRule As System.Security.AccessControl.AccessRule = New System.Security.AccessControl.FileSystemAccessRule(usersAccount,
            System.Security.AccessControl.FileSystemRights.Modify,
            System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
            System.Security.AccessControl.PropagationFlags.None,
            System.Security.AccessControl.AccessControlType.Allow)

            Dim administratorsRule As System.Security.AccessControl.AccessRule = New System.Security.AccessControl.FileSystemAccessRule(administratorsAccount,
                System.Security.AccessControl.FileSystemRights.FullControl,
                System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                System.Security.AccessControl.PropagationFlags.None,
                System.Security.AccessControl.AccessControlType.Allow)

            Dim creatorOwnerRule As System.Security.AccessControl.AccessRule = New System.Security.AccessControl.FileSystemAccessRule(creatorOwnerAccount,
                System.Security.AccessControl.FileSystemRights.FullControl,
                System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                System.Security.AccessControl.PropagationFlags.None,
                System.Security.AccessControl.AccessControlType.Allow)

            Dim systemRule As System.Security.AccessControl.AccessRule = New System.Security.AccessControl.FileSystemAccessRule(systemAccount,
                System.Security.AccessControl.FileSystemRights.FullControl,
                System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                System.Security.AccessControl.PropagationFlags.None,
                System.Security.AccessControl.AccessControlType.Allow)

            ' ModifyAccessRule with Add merges each rule into any existing allow rule for the same
            ' account instead of adding a second entry.
            directorySecurity.ModifyAccessRule(System.Security.AccessControl.AccessControlModification.Add, userRule, False)

            directorySecurity.ModifyAccessRule(System.Security.AccessControl.AccessControlModification.Add, administratorsRule, False)

            directorySecurity.ModifyAccessRule(System.Security.AccessControl.AccessControlModification.Add, creatorOwnerRule, False)

            directorySecurity.ModifyAccessRule(System.Security.AccessControl.AccessControlModification.Add, systemRule, False)

            ' Protection True blocks inheritance from the parent, and False for
            ' preserveInheritance drops the inherited rules instead of copying them. After
            ' SetAccessControl the folder keeps only its explicit rules, which include the four
            ' added here.
            directorySecurity.SetAccessRuleProtection(True, False)
            directory.SetAccessControl(directorySecurity)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Opens a connection built from the given settings, runs one query and returns the first
    ''' column of its first row as text. Any failure returns the same fallback value as a connection
    ''' that did not open.
    ''' </summary>
    Public Function GetConnectionStatus(ByVal asServerName As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand As String = a.u.쭹쭇()

        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, aIntegrated)
        Dim connection As SqlConnection = Nothing
        Dim command As SqlCommand
        Dim reader As SqlDataReader = Nothing

        Try
            ' This is set True before trying, so an exception leaves it True. Only an Open that
            ' returns in a non-open state sets it False.
            IsConnected = True
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            If connection.State <> ConnectionState.Open Then
                IsConnected = False
                Return (a.u.쮯())
            End If

            reader = command.ExecuteReader()

            Dim asResult As String

            ' The result of Read is not checked. With no row, GetValue throws and the Catch
            ' returns the fallback.
            reader.Read()
            asResult = reader.GetValue(0).ToString()
            reader.Close()

            connection.Close()
            Return (asResult)
        Catch ex As System.Exception
            Return (a.u.쮯())
        Finally
            ' The Finally block disposes the reader and connection on every path, including the
            ' early returns.
            If Not reader Is Nothing Then
                reader.Dispose()
            End If

            If Not connection Is Nothing Then
                connection.Dispose()
            End If
        End Try

    End Function

    Public Function GetVersion() As Object
        Dim Version() As String = My.Application.Info.Version.ToString.Split("."c)
        Return (Version(0) & a.u.쭹쭫() & Version(1) & a.u.쭹쭫() & Version(2))
    End Function

    ''' <summary>
    ''' Swaps each character of the first table for the character at the same index in the second,
    ''' then removes one fixed text and lowercases the result. The loop runs over the first table's
    ''' indexes, so the second table needs at least as many characters.
    ''' </summary>
    Public Function NormalizeText(text As String) As String
        Dim upper As Char() = a.u.쭹쮮().ToCharArray
        Dim lower As Char() = a.u.쭹쮨().ToCharArray

        For i As Integer = 0 To upper.GetUpperBound(0)
            ' The swaps run in table order, so a character produced by an earlier swap can be
            ' changed again by a later entry.
            text = text.Replace(upper(i), lower(i))
        Next

        text = text.Replace(a.u.쭡쭞(), a.u.쮯())
        Return (text.ToLower)
    End Function

#End Region

#Region "Getting basic information"
    ''' <summary>
    ''' All three keys are added first with the same default, so callers always get all three. A
    ''' missing file returns these defaults, and an error later on keeps whatever was filled before
    ''' it.
    ''' </summary>
    Public Function GetBasicInfo() As Object
        Dim Dict As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dict.Add(a.u.쭡쮄(), a.u.쮯())
        Dict.Add(a.u.쭡쮒(), a.u.쮯())
        Dict.Add(a.u.쭡쮦(), a.u.쮯())
        Try
            Dim hermes_xml As String

            hermes_xml = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & a.u.쭹쬼()
            If Not System.IO.File.Exists(hermes_xml) Then
                Return Dict
            End If

            Dim hermes_data As System.Xml.XmlDocument = New System.Xml.XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities that the file
            ' references.
            hermes_data.XmlResolver = Nothing
            Dim root As System.Data.DataSet = New DataSet

            hermes_data.Load(hermes_xml)
            ' The root element is read into a DataSet, so its child elements become tables. Two of
            ' the values below come from row 0 of one named table.
            root.ReadXml(New System.Xml.XmlTextReader(New System.IO.StringReader(hermes_data.DocumentElement.OuterXml)))
            Dim el As System.Xml.XmlNodeList = hermes_data.GetElementsByTagName(a.u.쭹쭴())

            ' Two values come from the first row of that table and the third from the first
            ' element with a given tag. A missing table, row or element throws, and the empty
            ' Catch swallows it, leaving the default for that key and for any key set after it.
            Dict(a.u.쭡쮄()) = root.Tables(a.u.쭹쮘()).Rows(0).Item(a.u.쭹쮱()).ToString()
            Dict(a.u.쭡쮒()) = el(0).InnerText
            Dict(a.u.쭡쮦()) = root.Tables(a.u.쭹쮘()).Rows(0).Item(a.u.쮥쭀()).ToString()

            'keep only the part before the first backslash.
            If Dict(a.u.쭡쮒()).Trim.Length > 0 Then
                Dim parts() As String = Dict(a.u.쭡쮒()).Split("\"c)
                Dict(a.u.쭡쮒()) = parts(0)
            End If

            WriteLog(a.u.쭹쭾() & Profiles.ProfileName & a.u.쭹쮑() & Dict(a.u.쭡쮄()) & a.u.쭑() & Dict(a.u.쭡쮒()))
        Catch ex As System.Exception
        End Try


        Return Dict
    End Function
#End Region

#Region "Export configuration of table"


    ''' <summary>
    ''' Returns the ids of the selected columns joined by a fixed separator, in the order of
    ''' DocumentGridColumns rather than the order in which they were selected.
    ''' </summary>
    Public Function GetSelectedColumnIds(selection As PresentationControls.ListSelectionWrapper(Of IColumn)) As Object
        Dim list As List(Of Integer) = New List(Of Integer)

        For Each column As IColumn In DocumentGridColumns
            If selection.FindObjectWithItem(column).Selected Then
                list.Add(column.Id)
            End If
        Next

        Return String.Join(a.u.쮣쭐(), list)
    End Function

    ''' <summary>
    ''' Skips grid columns 0 and 1 and returns one number per remaining column. A setting read on
    ''' each pass picks FillWeight over Width. FillWeight is a Single and CInt rounds half to even,
    ''' so 37.5 becomes 38.
    ''' </summary>
    Public Function GetColumnWidths(grid As DataGridView) As Object
        Dim list As List(Of Integer) = New List(Of Integer)

        For i As Integer = 2 To grid.Columns.Count - 1
            If CBool(Settings(a.u.쭡쮃())) Then
                list.Add(CInt(grid.Columns.Item(i).FillWeight.ToString))
            Else
                list.Add(CInt(grid.Columns.Item(i).Width.ToString))
            End If
        Next

        Return String.Join(a.u.쭹쮍(), list)
    End Function

    ''' <summary>
    ''' Selects each column in DocumentGridColumns whose Id, as text, appears in the comma-separated
    ''' list and clears all the others. For "3,7", columns 3 and 7 end up selected and every other
    ''' column is cleared.
    ''' </summary>
    Public Function SetSelectedColumnIds(selection As PresentationControls.ListSelectionWrapper(Of IColumn),
                       ids As String) As Object
        Dim list_of_id As List(Of String) = New List(Of String)
        ' Split keeps spaces, so "3, 7" yields " 7", which matches no id.
        list_of_id = ids.Split(","c).ToList

        For Each column As IColumn In DocumentGridColumns
            If list_of_id.Contains(CStr(column.Id)) Then
                selection.FindObjectWithItem(column).Selected = True
            Else
                selection.FindObjectWithItem(column).Selected = False
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Sets visibility only for columns from index 2 on, and the first two columns keep their
    ''' current state. For "2,4" on a six-column grid, columns 2 and 4 show and columns 3 and 5
    ''' hide.
    ''' </summary>
    Public Function SetVisibleColumns(grid As DataGridView,
                       indexes As String) As Object
        Dim list_of_index As List(Of String) = New List(Of String)
        list_of_index = indexes.Split(","c).ToList

        For Each column As DataGridViewColumn In grid.Columns
            If column.Index >= 2 Then
                If list_of_index.Contains(CStr(column.Index)) Then
                    grid.Columns.Item(column.Index).Visible = True
                Else
                    grid.Columns.Item(column.Index).Visible = False
                End If
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Splits widths on '|' and gives entry i minus 2 to column i, so "120|80" sets column 2 to 120
    ''' and column 3 to 80. An empty or blank string leaves the grid as it is.
    ''' </summary>
    Public Function SetColumnWidths(ByVal grid As DataGridView,
                       ByVal widths As String) As Object
        If widths.Trim.Length = 0 Then Return True
        Try
            Dim list_of_width As List(Of String) = New List(Of String)
            list_of_width = widths.Split("|"c).ToList

            ' With fewer entries than columns, the list index throws once the entries run out.
            ' Columns set before that keep their new size, and the error is logged.
            For i As Integer = 2 To grid.Columns.Count - 1
                If CBool(Settings(a.u.쭡쮃())) Then
                    grid.Columns.Item(i).FillWeight = CInt(list_of_width(i - 2))
                Else
                    grid.Columns.Item(i).Width = CInt(list_of_width(i - 2))
                End If
            Next
        Catch ex As System.Exception
            WriteLog(ex.Message)
        End Try

        Return True
    End Function

#End Region

#Region "Setting non-public properties"

    ''' <summary>
    ''' Sets one non-public instance property, whose name comes from a fixed text, on the object's
    ''' runtime type. GetProperty returns Nothing when that type has no such property, and SetValue
    ''' then throws to the caller.
    ''' </summary>
    Public Function SetNonPublicProperty(ByVal target As Object,
                       value As Boolean) As Object
        Dim tab As Type = target.GetType
        Dim Prop As Reflection.PropertyInfo = tab.GetProperty(a.u.쭹쮙(), Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Prop.SetValue(target, value, Nothing)
        Return True
    End Function
#End Region

#Region "Returning information about User and Computer"

    ''' <summary>
    ''' Returns True as soon as any claim of the current Windows identity has a value equal to a
    ''' fixed text, and False when none does.
    ''' </summary>
    Public Function CanManageProfiles() As Boolean
        For Each claim As System.Security.Claims.Claim In System.Security.Principal.WindowsIdentity.GetCurrent.Claims
            If claim.Value = a.u.쭹쮝() Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Selection factors for the lists"
    ''' <summary>
    ''' Joins the first-column values of the checked items with a fixed separator. The items must
    ''' wrap DataRows, and FillCheckBoxCombo builds them with the key in column 0.
    ''' </summary>
    Public Function GetCheckedIds(ByVal sender As PresentationControls.CheckBoxComboBox) As Object
        Dim result As List(Of String) = New List(Of String)
        For I As Integer = 0 To sender.CheckBoxItems.Count - 1
            If sender.CheckBoxItems(I).Checked Then
                With DirectCast(sender.CheckBoxItems(I).ComboBoxItem,
                    PresentationControls.ObjectSelectionWrapper(Of System.Data.DataRow))
                    result.Add(.Item(0).ToString)
                End With
            End If
        Next

        Return String.Join(a.u.쮣쭐(), result)
    End Function

    ''' <summary>
    ''' Checks every item whose first-column value is in setting but never unchecks the others, so
    ''' earlier checks stay. On Error Resume Next skips any failing step and carries on.
    ''' </summary>
    Public Function SetCheckedIds(ByVal sender As PresentationControls.CheckBoxComboBox,
                        ByVal setting As List(Of String)) As Object
        On Error Resume Next
        If setting Is Nothing Or setting.Count = 0 Then Return False
        For I As Integer = 0 To sender.CheckBoxItems.Count - 1

            With DirectCast(sender.CheckBoxItems(I).ComboBoxItem,
                            PresentationControls.ObjectSelectionWrapper(Of System.Data.DataRow))
                If setting.Contains(.Item(0).ToString) Then
                    sender.CheckBoxItems(I).Checked = True
                End If
            End With

        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds a two-column table of key and value from setting, key first, and binds its rows
    ''' through a selection wrapper. Because of On Error Resume Next, a failing step is skipped and
    ''' the function still returns True.
    ''' </summary>
    Public Function FillCheckBoxCombo(ByVal sender As PresentationControls.CheckBoxComboBox,
                        ByVal setting As Dictionary(Of Object, Object)) As Object
        On Error Resume Next
        Dim result As New DataTable
        result.Columns.Add(a.u.쮣쭳())
        result.Columns.Add(a.u.쭡쮏())

        For Each s As KeyValuePair(Of Object, Object) In setting
            result.Rows.Add(s.Key, s.Value)
        Next

        sender.DataSource = New PresentationControls.ListSelectionWrapper(Of System.Data.DataRow)(CType(result.Rows, System.Collections.IEnumerable), a.u.쭡쮏())
        sender.DisplayMemberSingleItem = a.u.쭡쮏()
        sender.DisplayMember = a.u.쭡쮳()
        sender.ValueMember = a.u.쭡쭉()
        Return True
    End Function


#End Region

#Region "Getting lists of different params"

    ''' <summary>
    ''' Returns an id and name table loaded from the given server and database. An empty database
    ''' name or IsConnected False returns the table with its columns and no rows. Only SqlException
    ''' is caught, and after one the rows read so far are returned.
    ''' </summary>
    Public Function GetStashes(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand As String = a.u.쭹쭂()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                ' The first column must be an SQL int and the second a non-null string, and ids
                ' are stored as text.
                returnTable.Rows.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Loads the same way as GetStashes, with a different query.
    ''' </summary>
    Public Function GetTraits(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand As String = a.u.쭹쮧()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                returnTable.Rows.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Loads the same way as GetStashes, with its own query.
    ''' </summary>
    Public Function GetGroups(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand As String = a.u.쭹쮈()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                returnTable.Rows.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Loads the same way, but reads the first column with GetValue, so it need not be an int.
    ''' </summary>
    Public Function GetCategories(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand As String = a.u.쭹쮌()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                returnTable.Rows.Add(reader.GetValue(0), reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

#End Region

#Region "Works"

    ''' <summary>
    ''' Appends one line built from the long time, long date and message to the log file in
    ''' Profiles.AppLogFolder; AppendText creates the file when it is missing. On Error Resume Next
    ''' makes a logging failure silent, so callers inside Catch blocks never get a second exception
    ''' from here.
    ''' </summary>
    Public Sub WriteLog(ByVal message As String)
        On Error Resume Next
        Using sw As System.IO.StreamWriter = System.IO.File.AppendText(Profiles.AppLogFolder & a.u.쭹쭠())
            sw.WriteLine(a.u.쭹쭎(), DateTime.Now.ToLongTimeString, DateTime.Now.ToLongDateString(), message)
        End Using
    End Sub

    ''' <summary>
    ''' Keeps only the last 1000 lines of the log. With 1250 lines, the first 250 are removed and
    ''' the other 1000 are written back through a public static IO.File method named by a fixed
    ''' text. The log file must exist, because ReadAllLines throws otherwise and nothing here
    ''' catches it.
    ''' </summary>
    Public Sub TrimLog()
        Dim Dziennik As String = Profiles.AppLogFolder & a.u.쭹쭠()
        Dim Linie As Integer = IO.File.ReadAllLines(Dziennik).Length

        If Linie > 1000 Then
            Dim nadmiar As Integer = Linie - 1000
            Dim listCopy As New List(Of String)(IO.File.ReadAllLines(Dziennik))
            listCopy.RemoveRange(0, nadmiar)
            GetType(IO.File).InvokeMember(a.u.쭹쭑(),
                Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static,
                Nothing, Nothing, New Object() {Dziennik, listCopy.ToArray()})
        End If
    End Sub

    ''' <summary>
    ''' Replaces fixed tokens in template, one after another, with values from the reader's current
    ''' row, so the reader must be on a row. Nullable columns fall back to a fixed text. The other
    ''' columns must be non-null, or CStr throws.
    ''' </summary>
    Public Function FillTemplate(ByVal template As String,
                       ByRef reader As SqlDataReader)
        Dim result As String

        result = template.Replace(a.u.쭹쭀(), CStr(reader.Item(a.u.쭹쮬())))
        result = result.Replace(a.u.쭹쮲(), CStr(If(IsDBNull(reader.Item(a.u.쭹쭒())), a.u.쭹쭓(), reader.Item(a.u.쭹쭒()))))
        result = result.Replace(a.u.쭹쭩(), CStr(If(IsDBNull(reader.Item(a.u.쭹쮓())), a.u.쭹쭓(), reader.Item(a.u.쭹쮓()))))
        result = result.Replace(a.u.쭹쬺(), CStr(If(IsDBNull(reader.Item(a.u.쮠쭆())), a.u.쭹쭓(), reader.Item(a.u.쮠쭆()))))
        result = result.Replace(a.u.쭹쭷(), CStr(If(IsDBNull(reader.Item(a.u.쭹쭿())), a.u.쭹쭓(), reader.Item(a.u.쭹쭿()))))
        result = result.Replace(a.u.쭹쮵(), CStr(reader.Item(a.u.쭹쭊())))
        ' The same date column is parsed four times and formatted four different ways.
        ' DateTime.Parse uses the current culture, so the stored text must be readable in it.
        result = result.Replace(a.u.쭹쮕(), DateTime.Parse(CStr(reader.Item(a.u.쭹쭋()))).ToString(a.u.쭹쭣()))
        result = result.Replace(a.u.쭹쮏(), DateTime.Parse(CStr(reader.Item(a.u.쭹쭋()))).ToString(a.u.쭹쮳()))
        result = result.Replace(a.u.쭹쭉(), DateTime.Parse(CStr(reader.Item(a.u.쭹쭋()))).ToString(a.u.쭹쮟()))
        result = result.Replace(a.u.쭹쮯(), DateTime.Parse(CStr(reader.Item(a.u.쭹쭋()))).ToString(a.u.쭹쮄()))
        result = result.Replace(a.u.쭹쮒(), CStr(reader.Item(a.u.쭹쮦())))
        result = result.Replace(a.u.쭹쭱(), CStr(reader.Item(a.u.쮠쭥())))
        ' Item throws KeyNotFoundException when the id is not in 쮤쭐, the map that 쮥 fills.
        result = result.Replace(a.u.쭹쮎(), 쮤쭐.Item(CInt(reader.Item(a.u.쮠쬸()))))
        ' The first call passes the fallback kind and the second passes the row's own kind column,
        ' so the two tokens can translate the same code differently.
        result = result.Replace(a.u.쭹쮰(), CStr(TranslateCode(CStr(reader.Item(a.u.쮠쮊())), a.u.쮯())))
        result = result.Replace(a.u.쭹쮂(), CStr(TranslateCode(CStr(reader.Item(a.u.쮠쮊())), CStr(reader.Item(a.u.쭹쭛())))))
        ' The replacements from here on act on the whole text, including values already inserted
        ' above, so data that contains these texts is changed too.
        result = result.Replace(a.u.쮣쭚(), a.u.쭹쭨())
        result = result.Replace(a.u.쭹쮩(), a.u.쭹쭨())
        result = result.Replace(a.u.쭹쮩(), a.u.쭹쭨())
        result = result.Replace(a.u.쭡쭞(), a.u.쮯())
        result = result.Replace(a.u.쭹쮃(), a.u.쮯())
        result = result.Replace(a.u.쮣쭐(), a.u.쮯())
        result = result.Replace(a.u.쬹쭵(), a.u.쮯())
        result = result.Replace(a.u.쭹쭧(), a.u.쮯())
        result = result.Replace(a.u.쭹쭼(), a.u.쮯())
        result = result.Replace(a.u.쭹쮍(), a.u.쮯())
        result = result.Replace(a.u.쭹쬾(), a.u.쮯())

        Return result
    End Function

    ''' <summary>
    ''' Maps each of eight fixed input texts to its paired output. Any other input is returned
    ''' unchanged.
    ''' </summary>
    Public Function 쮤(ByVal value As String) As Object
        Dim result As String = a.u.쮯()
        Select Case value
            Case a.u.쭹쮫()
                result = a.u.쭹쭌()
            Case a.u.쭹쮔()
                result = a.u.쭹쮗()
            Case a.u.쭹쮚()
                result = a.u.쭹쮢()
            Case a.u.쭹쮋()
                result = a.u.쭹쭽()
            Case a.u.쭹쭏()
                result = a.u.쭹쮇()
            Case a.u.쭹쭶()
                result = a.u.쭹쮐()
            Case a.u.쭹쮜()
                result = a.u.쭹쭁()
            Case a.u.쭹쭗()
                result = a.u.쭹쭘()
            Case Else
                result = value
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Builds a text-to-text dictionary seeded with one fixed pair, then adds each row of the query
    ''' that GetStashes also uses, on the default connection. A row whose id equals the seeded key
    ''' makes Add throw an ArgumentException, which the SqlException handler does not catch.
    ''' </summary>
    Public Function 쮠() As Object
        Dim asCommand As String = a.u.쭹쭂()
        Dim connectionString As String = 찰.DBConnect.GetConnectString()
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim result As New Dictionary(Of String, String)

        result.Add(a.u.쭡쮗(), a.u.쬹쭣())

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                result.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))

            End While

            connection.Close()
            Return result
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Works like 쮠, with another query and another seeded text.
    ''' </summary>
    Public Function 쬹() As Object
        Dim asCommand As String = a.u.쭹쭸()
        Dim connectionString As String = 찰.DBConnect.GetConnectString()
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim result As New Dictionary(Of String, String)

        result.Add(a.u.쭡쮗(), a.u.쭹쭰())

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                result.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))

            End While

            connection.Close()
            Return result
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return result
    End Function

    ''' <summary>
    ''' With an empty kind or the fixed general kind, translates name through a table of nine pairs
    ''' that works in both directions; any other kind uses a table for that kind. A name that
    ''' matches no case yields the fixed default, not the name itself.
    ''' </summary>
    Public Function TranslateCode(ByVal name As String,
                       ByVal kind As String) As Object
        Dim result As String = a.u.쮯()
        If kind.Length = 0 OrElse kind = a.u.쭡쮗() Then
            ' Each of the nine first-side values, the same nine that TranslatableCodes holds, maps
            ' to a second-side value, and that value maps back. Translating twice therefore
            ' returns the original.
            Select Case name.Trim
                Case a.u.쮣쮰()
                    result = a.u.쬹쭲()
                Case a.u.쮣쮂()
                    result = a.u.쬹쮛()
                Case a.u.쮣쭛()
                    result = a.u.쬹쮀()
                Case a.u.쮣쮩()
                    result = a.u.쭹쭟()
                Case a.u.쮣쮃()
                    result = a.u.쭹쮅()
                Case a.u.쮣쭧()
                    result = a.u.쭹쮞()
                Case a.u.쮣쭼()
                    result = a.u.쭹쭲()
                Case a.u.쮣쭨()
                    result = a.u.쭙쮥()
                Case a.u.쬹쮠()
                    result = a.u.쭹쮴()
                Case a.u.쬹쭲()
                    result = a.u.쮣쮰()
                Case a.u.쬹쮛()
                    result = a.u.쮣쮂()
                Case a.u.쬹쮀()
                    result = a.u.쮣쭛()
                Case a.u.쭹쭟()
                    result = a.u.쮣쮩()
                Case a.u.쭹쮅()
                    result = a.u.쮣쮃()
                Case a.u.쭹쮞()
                    result = a.u.쮣쭧()
                Case a.u.쭹쭲()
                    result = a.u.쮣쭼()
                Case a.u.쭙쮥()
                    result = a.u.쮣쭨()
                Case a.u.쭹쮴()
                    result = a.u.쬹쮠()
            End Select
        Else
            ' Three kinds have their own name tables. The last two kinds give one fixed result
            ' whatever the name, and any other kind leaves the default.
            Select Case kind.Trim
                Case a.u.쭡쭽()
                    Select Case name.Trim
                        Case a.u.쭡쭽()
                            result = a.u.쭹쮀()
                        Case a.u.쬹쭲()
                            result = a.u.쭹쮁()
                        Case a.u.쬹쮁()
                            result = a.u.쭹쮛()
                        Case a.u.쬹쮛()
                            result = a.u.쭹쭕()
                        Case a.u.쬹쮊()
                            result = a.u.쭹쭭()
                        Case a.u.쭹쮞()
                            result = a.u.쭹쭬()
                        Case a.u.쭹쮴()
                            result = a.u.쭹쮊()
                        Case a.u.쭙쮥()
                            result = a.u.쭹쬽()
                    End Select
                Case a.u.쬹쭲()
                    Select Case name.Trim
                        Case a.u.쭡쭽()
                            result = a.u.쭹쭞()
                        Case a.u.쬹쭲()
                            result = a.u.쭹쭝()
                        Case a.u.쬹쮊()
                            result = a.u.쭹쬸()
                        Case a.u.쭹쮞()
                            result = a.u.쬹쮣()
                        Case a.u.쭙쮥()
                            result = a.u.쬹쮤()
                    End Select
                Case a.u.쬹쮴()
                    Select Case name.Trim
                        Case a.u.쬹쭲()
                            result = a.u.쭹쭺()
                        Case a.u.쬹쮊()
                            result = a.u.쭹쭃()
                        Case a.u.쭹쮞()
                            result = a.u.쭹쭅()
                        Case a.u.쭙쮥()
                            result = a.u.쭹쭤()
                    End Select
                Case a.u.쬹쮀()
                    result = a.u.쭹쬿()
                Case a.u.쬹쮁()
                    result = a.u.쭹쬷()
            End Select
        End If
        Return result
    End Function

    ''' <summary>
    ''' Lists the supported databases on a server by their display text and refills both name maps.
    ''' Any failure shows a warning and returns the list built so far.
    ''' </summary>
    Public Function GetDatabaseList(ByVal server As String,
                       ByVal user As String,
                       ByVal password As String,
                       ByVal Integrated As Boolean) As Object
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim asCommand As String = a.u.쭹쭻()
        Dim list As New List(Of String)
        Dim connectionString As String

        Try
            connectionString = 찰.DBConnect.GetConnectString(server, user, password, Integrated)
            IsConnected = True

            ' Both maps are cleared first, so after a failed call they hold only the databases
            ' listed before the error.
            DatabaseDisplayNames.Clear()
            DatabasesByDisplayName.Clear()

            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand

            connection.Open()
            If connection.State <> ConnectionState.Open Then
                IsConnected = False
                Return list
            End If

            reader = command.ExecuteReader()
            While reader.Read
                ' IsSupportedDatabase opens its own connection for every database row, in addition
                ' to the connection used for the display-name lookup below.
                If Not IsSupportedDatabase(server, reader.Item(a.u.쭡쮋()).ToString, user, password, Integrated) Then Continue While

                Dim name1, name2 As String

                ' A second connection is needed because the outer reader still holds the first one
                ' open.
                Dim new_connection As New SqlConnection(connectionString)
                new_connection.Open()
                Dim dt As New DataTable

                Using sda As New SqlDataAdapter(a.u.쭹쭖() & reader.Item(a.u.쭡쮋()).ToString & a.u.쭹쭦(), new_connection)
                    sda.Fill(dt)
                End Using

                ' A display value longer than one character replaces the raw name. An empty or
                ' one-character value, or no row at all, keeps the raw name. For database db1
                ' whose lookup gives Main office, the list shows Main office,
                ' DatabaseDisplayNames(db1) is Main office and DatabasesByDisplayName(Main office)
                ' is db1.
                If dt.Rows.Count > 0 Then
                    If dt.Rows(0).Item(a.u.쭹쮆()).ToString.Length > 1 Then
                        name1 = CStr(dt.Rows(0).Item(a.u.쭹쮆()))
                        name2 = reader.Item(a.u.쭡쮋()).ToString
                    Else
                        name1 = reader.Item(a.u.쭡쮋()).ToString
                        name2 = reader.Item(a.u.쭡쮋()).ToString
                    End If
                Else
                    name1 = reader.Item(a.u.쭡쮋()).ToString
                    name2 = reader.Item(a.u.쭡쮋()).ToString
                End If

                ' A repeated display text or raw name makes Add throw, and the bare Catch then
                ' ends the listing.
                DatabaseDisplayNames.Add(name2, name1)
                DatabasesByDisplayName.Add(name1, name2)

                list.Add(name1)
                new_connection.Close()
            End While

            connection.Close()
        Catch
            MsgBox(a.u.쭹쮉(), MsgBoxStyle.Exclamation)
        End Try

        Return list

    End Function

    ''' <summary>
    ''' Returns True only when the query for that database returns a first value that converts to
    ''' the integer 1. No row, another value or any error gives False.
    ''' </summary>
    Public Function IsSupportedDatabase(ByVal server As String,
                       ByVal database As String,
                       ByVal user As String,
                       ByVal password As String,
                       ByVal integrated As Boolean) As Object
        Dim result As Boolean = False
        Try
            Dim connectionString As String = 찰.DBConnect.GetConnectString(server, user, password, integrated)
            Dim connection As SqlConnection
            Dim command As SqlCommand
            Dim reader As SqlDataReader


            connection = New SqlConnection(connectionString)
            connection.Open()

            command = connection.CreateCommand()
            command.CommandText = a.u.쭹쭖() & database & a.u.쭹쭳()

            reader = command.ExecuteReader()

            If reader.Read() Then
                If CInt(reader.GetValue(0)) = 1 Then
                    result = True
                End If
            End If

            connection.Close()
        Catch ex As System.Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Starts from the database name and replaces it with the first column of the first row. With
    ''' no row or any error, the name itself is returned.
    ''' </summary>
    Public Function GetDatabaseDisplayName(ByVal server As String,
                       ByVal database As String,
                       ByVal user As String,
                       ByVal password As String,
                       ByVal integrated As Boolean) As Object
        Dim result As String = database
        Try
            Dim connectionString As String = 찰.DBConnect.GetConnectString(server, user, password, integrated)
            Dim connection As SqlConnection
            Dim command As SqlCommand
            Dim reader As SqlDataReader

            connection = New SqlConnection(connectionString)
            connection.Open()

            command = connection.CreateCommand()
            command.CommandText = a.u.쭹쭖() & database & a.u.쭹쮡()
            reader = command.ExecuteReader()

            reader.Read()
            result = reader.GetString(0)
            connection.Close()
        Catch ex As System.Exception
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Clears the 쮤쭐 pair and seeds key 0 before the database check, so even an early return leaves
    ''' the seeded entry. Each row then goes into both maps and into the returned table. A repeated
    ''' id or text throws an ArgumentException, which is not caught here.
    ''' </summary>
    Public Function 쮥(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쭆()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        쮤쭥.Clear()
        쮤쭐.Clear()

        쮤쭐.Add(0, a.u.쬹쭅())
        쮤쭥.Add(a.u.쬹쭅(), 0)

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                쮤쭐.Add(CInt(reader.Item(a.u.쭹쭐())), reader.Item(a.u.쬹쭫()).ToString)
                쮤쭥.Add(reader.Item(a.u.쬹쭫()).ToString, CInt(reader.Item(a.u.쭹쭐())))
                returnTable.Rows.Add(reader.Item(a.u.쭹쭐()).ToString, reader.Item(a.u.쬹쭫()).ToString)
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Clears the 쮤쭄 pair without a seed and fills it and the returned table from the same rows.
    ''' Each id is turned into text and then back into an Integer.
    ''' </summary>
    Public Function 쭙(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쭥()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        쮤쭔.Clear()
        쮤쭄.Clear()

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                쮤쭄.Add(CInt(reader.GetSqlInt32(0).ToString), reader.GetString(1))
                쮤쭔.Add(reader.GetString(1), CInt(reader.GetSqlInt32(0).ToString))
                returnTable.Rows.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Loads an id and name table and fills no shared maps.
    ''' </summary>
    Public Function 쭹(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쭄()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                returnTable.Rows.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Works like 쭙, but for the 쮤쭍 pair.
    ''' </summary>
    Public Function 쮭(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쭔()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnTable As DataTable

        쮤쭵.Clear()
        쮤쭍.Clear()

        returnTable = New DataTable
        returnTable.Columns.Add(a.u.쮣쭳())
        returnTable.Columns.Add(a.u.쭡쮏())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnTable

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                쮤쭍.Add(CInt(reader.GetSqlInt32(0).ToString), reader.GetString(1))
                쮤쭵.Add(reader.GetString(1), CInt(reader.GetSqlInt32(0).ToString))
                returnTable.Rows.Add(reader.GetSqlInt32(0).ToString, reader.GetString(1))
            End While

            connection.Close()
            Return returnTable
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnTable
    End Function

    ''' <summary>
    ''' Returns an id-to-text dictionary seeded with key 0. Each text joins the second and third
    ''' columns with a fixed separator. The first column is parsed from its text form, so it must
    ''' hold an integer.
    ''' </summary>
    Public Function 쭪(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쭍()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim returnDictionary As Dictionary(Of Integer, String)

        returnDictionary = New Dictionary(Of Integer, String)
        returnDictionary.Add(0, a.u.쮯())

        If asDatabase.Length = 0 Or Not IsConnected Then Return returnDictionary

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                returnDictionary.Add(Integer.Parse(CStr(reader.GetValue(0))), reader.GetString(1) & a.u.쮣쭚() & reader.GetString(2))
            End While

            connection.Close()
            Return returnDictionary
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return returnDictionary
    End Function

    ''' <summary>
    ''' Runs a scalar query with the id appended and returns the value as text when the check finds
    ''' one. Otherwise, or after a logged error, it returns the fixed fallback.
    ''' </summary>
    Public Function 쬶(ByVal id As Integer) As Object
        Dim connectionString As String = 찰.DBConnect.GetConnectString()

        Dim result As New DataTable
        Dim connection As New SqlConnection(connectionString)

        Try
            Dim Command As SqlCommand = connection.CreateCommand()
            Command.CommandText = a.u.쭹쭵() & CStr(id)
            connection.Open()
            Dim value As Object = Command.ExecuteScalar()
            If value <> Nothing Then
                connection.Close()
                Return value.ToString
            End If
        Catch ex As Exception
            WriteLog(a.u.쭹쭈() & ex.ToString)
            connection.Close()
        End Try

        Return a.u.쮯()
    End Function

    ''' <summary>
    ''' Runs one statement and ignores any rows. It returns True when no exception occurs, and False
    ''' after an early check or any exception.
    ''' </summary>
    Public Function 쭇(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쬻()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand

        If asDatabase.Length = 0 Or Not IsConnected Then Return False

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            Call command.ExecuteReader()

            connection.Close()
        Catch ex As System.Exception
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Formats the first two string columns of each row into one line with a fixed format. A null
    ''' in either column makes GetString throw.
    ''' </summary>
    Public Function 쭫(ByVal asServerName As String, ByVal asDatabase As String, ByVal asUser As String, ByVal asPassword As String, ByVal aIntegrated As Boolean)
        Dim asCommand2 As String = a.u.쭹쭚()
        Dim connectionString As String = 찰.DBConnect.GetConnectString(asServerName, asUser, asPassword, asDatabase, aIntegrated)
        Dim connection As SqlConnection
        Dim command As SqlCommand
        Dim reader As SqlDataReader
        Dim result As List(Of String)

        result = New List(Of String)

        If asDatabase.Length = 0 Or Not IsConnected Then Return result

        Try
            connection = New SqlConnection(connectionString)
            command = connection.CreateCommand()
            command.CommandText = asCommand2

            connection.Open()
            reader = command.ExecuteReader()

            While reader.Read
                result.Add(String.Format(a.u.쭹쭢(), reader.GetString(0), reader.GetString(1)))
            End While

            connection.Close()
            Return result
        Catch ex As SqlException
            WriteLog(a.u.쮤쮵() & ex.ToString)
        End Try

        Return result
    End Function
#End Region

#Region "Special"

    ''' <summary>
    ''' When the file has more than limit lines, keeps its last limit minus 60 lines and rewrites
    ''' it, then returns the whole text. With limit 200 and 250 lines, 140 lines remain. A missing
    ''' file returns the fallback text.
    ''' </summary>
    Public Function ReadLastLines(ByVal fileName As String,
                       ByVal limit As Integer) As Object
        If IO.File.Exists(fileName) AndAlso IO.File.ReadAllLines(fileName).Length > limit Then
            Dim zostaje As Integer = limit - 60
            Dim listCopy As New List(Of String)(IO.File.ReadAllLines(fileName))
            listCopy.RemoveRange(0, listCopy.Count - zostaje)
            IO.File.WriteAllLines(fileName, listCopy.ToArray)
        End If

        Dim result As String = a.u.쮯()
        If IO.File.Exists(fileName) = True Then result = IO.File.ReadAllText(fileName)
        Return result
    End Function

    ''' <summary>
    ''' WriteAllText creates the file when it is missing and overwrites it otherwise.
    ''' </summary>
    Public Function ClearFile(ByVal fileName As String) As Object
        IO.File.WriteAllText(fileName, a.u.쮯())
        Return True
    End Function

    ''' <summary>
    ''' Starts this executable again through the shell with a fixed verb and the argument wrapped in
    ''' two fixed texts. Verb takes effect only when UseShellExecute is True. A Win32Exception from
    ''' Process.Start ends the call quietly, and other exceptions go to the caller.
    ''' </summary>
    Public Sub StartNewInstance(ByVal argument As String)
        Dim startInfo As ProcessStartInfo = New ProcessStartInfo With {
            .UseShellExecute = True,
            .WorkingDirectory = System.Environment.CurrentDirectory,
            .FileName = Application.ExecutablePath,
            .Arguments = a.u.쭹쭯() & argument & a.u.쭡쭞(),
            .Verb = a.u.쭡쮊()
        }
        Try
            Process.Start(startInfo)
        Catch ex1 As Win32Exception
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' UserName has no domain part, so the account is resolved by name on this machine.
    ''' SetAccessRule after AddAccessRule replaces the account's allow rules with this one
    ''' full-control rule, inherited by subfolders and files. A failure logs the path and the
    ''' message and returns False.
    ''' </summary>
    Public Function GrantCurrentUserFullControl(ByVal path As String) As Object
        Try
            Dim aktualny As String = System.Environment.UserName
            Dim info As New System.IO.DirectoryInfo(path)
            Dim security As System.Security.AccessControl.DirectorySecurity = info.GetAccessControl(System.Security.AccessControl.AccessControlSections.All)

            Dim rule As New System.Security.AccessControl.FileSystemAccessRule(aktualny, System.Security.AccessControl.FileSystemRights.FullControl,
                    System.Security.AccessControl.InheritanceFlags.ContainerInherit Or System.Security.AccessControl.InheritanceFlags.ObjectInherit,
                    System.Security.AccessControl.PropagationFlags.None,
                    System.Security.AccessControl.AccessControlType.Allow)


            security.AddAccessRule(rule)
            security.SetAccessRule(rule)

            info.SetAccessControl(security)
        Catch ex As System.Exception
            WriteLog(a.u.쭹쭮() & path)
            WriteLog(ex.Message)
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Counts the rows whose cell in column converts to value, and EditedFormattedValue includes an
    ''' edit not yet committed. If the query throws, On Error Resume Next skips the Return and the
    ''' function gives 0.
    ''' </summary>
    Public Function CountCheckedRows(ByVal grid As DataGridView,
                       ByVal column As Integer,
                       ByVal value As Boolean) As Integer
        On Error Resume Next
        Return (From Row As DataGridViewRow In grid.Rows Where CBool(Row.Cells(column).EditedFormattedValue) = value).Count
    End Function

    ''' <summary>
    ''' Returns the column-1 value of each row whose cell in column is checked, counting uncommitted
    ''' edits too. The column must hold check-box cells, because TryCast gives Nothing for any other
    ''' cell type.
    ''' </summary>
    Public Function GetSelectedIds(ByVal grid As DataGridView,
                       ByVal column As Integer) As List(Of Integer)
        Dim result As New List(Of Integer)
        For i As Integer = 0 To grid.RowCount - 1
            If CBool(TryCast(grid.Item(column, i), DataGridViewCheckBoxCell).EditedFormattedValue) Then
                result.Add(CInt(grid.Rows(i).Cells(1).EditedFormattedValue))
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Writes the visible grid to filePath, overwriting it. The file gets fixed opening lines, one
    ''' width line and one header line per visible column, then a height line, the cell lines and a
    ''' closing line for each visible row. A skipColumn of -1 matches no index, so every visible
    ''' column is written.
    ''' </summary>
    Public Function ExportGrid(ByVal sourceGrid As DataGridView,
                 ByVal filePath As String,
                Optional skipColumn As Integer = -1) As Boolean
        Dim writer As IO.StreamWriter = Nothing

        Try
            writer = New IO.StreamWriter(filePath, False)
            writer.WriteLine(a.u.쭹쮪())
            writer.WriteLine(a.u.쭹쭜())
            writer.WriteLine(a.u.쭹쮖())

            writer.WriteLine(a.u.쮭쬶())
            writer.WriteLine(a.u.쮭쭡())

            writer.WriteLine(a.u.쮭쮣())
            writer.WriteLine(a.u.쮭쮤())

            writer.WriteLine(a.u.쮭쮠())
            writer.WriteLine(a.u.쮭쬹())

            writer.WriteLine(a.u.쮭쮥())
            writer.WriteLine(a.u.쮭쭙())
            writer.WriteLine(a.u.쮭쬹())

            writer.WriteLine(a.u.쮭쭹())
            writer.WriteLine(a.u.쮭쮭())

            writer.WriteLine(a.u.쮭쭪())

            ' The width, header and cell loops all use the same skip and visibility test, so each
            ' row's cells line up with the columns declared here.
            For i As Integer = 0 To sourceGrid.Columns.Count - 1
                If Not i = skipColumn AndAlso sourceGrid.Columns.Item(i).Visible = True Then writer.WriteLine(String.Format(a.u.쮭쭇(), sourceGrid.Columns.Item(i).Width))
            Next i
            writer.WriteLine(a.u.쮭쭫())

            For i As Integer = 0 To sourceGrid.Columns.Count - 1
                If Not i = skipColumn AndAlso sourceGrid.Columns.Item(i).Visible = True Then writer.WriteLine(String.Format(a.u.쮭쮮(), sourceGrid.Columns.Item(i).HeaderText))
            Next i

            writer.WriteLine(a.u.쮭쮨())

            ' When AllowUserToAddRows is True, the grid's last row is its new-row entry, so the
            ' loop stops one row earlier. With 5 rows it exports rows 0 to 3.
            Dim stop_at_after As Integer
            If sourceGrid.AllowUserToAddRows Then
                stop_at_after = 2
            Else
                stop_at_after = 1
            End If

            For i As Integer = 0 To sourceGrid.RowCount - stop_at_after
                If sourceGrid.Rows(i).Visible = True Then
                    writer.WriteLine(String.Format(a.u.쮭쬼(), sourceGrid.Rows(i).Height))
                    For ii As Integer = 0 To sourceGrid.Columns.Count - 1
                        If ii <> skipColumn Then
                            If sourceGrid.Columns.Item(ii).Visible = True Then
                                Dim nul As String = Convert.ToString(sourceGrid.Item(ii, i).Value)
                                ' Convert.ToString turns a null cell into an empty string.
                                ' Comparing with Nothing is also true for an empty string, so both
                                ' cases write the fallback text.
                                If nul = Nothing Then nul = a.u.쮯()
                                writer.WriteLine(String.Format(a.u.쮭쭴(), nul.ToString))
                            End If
                        End If
                    Next ii
                    writer.WriteLine(a.u.쮭쮨())
                End If
            Next

            writer.WriteLine(a.u.쮭쮘())
            writer.WriteLine(a.u.쮭쮱())
            writer.WriteLine(a.u.쮭쭾())

            ' On failure the writer is disposed, a warning is shown and False is returned, and the
            ' file may be left partly written.
            writer.Close()
        Catch ex As Exception
            MsgBox(a.u.쮭쮑(), MsgBoxStyle.Exclamation)
            writer?.Dispose()
            Return False
        End Try

        Return True
    End Function

#End Region
End Module
End Namespace
