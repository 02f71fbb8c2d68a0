Imports System.Management
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Mime
Imports System.Web
Imports System.Xml
Imports System.Xml.XPath


''' <summary>
''' Licenses the application to one machine by building a hardware fingerprint, checking it against
''' a remote service, and caching the outcome in an encrypted local file. The constructor fills the
''' fingerprint fields through 챝, and every request method then posts those fields as a form body
''' through PostRequest and parses the newline-separated reply whose first line holds
''' colon-separated codes. 채 writes the cache as a fixed-order string list and 찖 reads it back by
''' the same indexes, so the two must change together. The public fields are shared state: request
''' methods write status codes and server messages into 챆, 쯩 and 쯨, and callers read them
''' afterwards.
''' </summary>
Public Class 쯾

    Public Const u As Integer = 1 'License : 사용자용
    Public Const v As Integer = 2 'License : 기한만료
    Public Const w As Integer = 0 'License : 유효하지않음
    ''' <summary>
    ''' u, v, w and aa are the values stored in 챆; z shares the value 2 with v, so setting 챆 = z
    ''' reads back as v in 쯵.
    ''' </summary>
    Public Const x As Integer = -1 'License : 분실처리가 된 결과 값

    Public Const y As Integer = 1 '최근 체크 결과 값 : 라이센스 사용 가능
    Public Const z As Integer = 2 '최근 체크 결과 값 : 라이센스 사용 기간 만료
    Public Const aa As Integer = 3 '최근 체크 결과 값 : 라이센스 사용 불가능

    Public Const 챂 As Integer = 0 '최근 체크 결과 값

    Public 창 As String 'License Key
    Public 찧 As String 'License User Identifier
    Public 쯥 As String 'PC Name
    Public 쯣 As String 'Windows Key
    Public 찌 As String 'MotherBoard Key
    Public 찐 As String 'BIOS Key
    Public 챒 As String 'CPU Key
    Public 찫 As String 'DISK Key
    Public 찉 As String 'Application Name
    Public 찆 As String 'Application Key
    Public 찱 As String 'User Name
    Public 쯶 As String 'User Email
    Public 찛 As Integer 'Registerable PC Count
    Public 쯸 As Integer 'Registered PC Count
    Public 차 As DateTime 'Expired Date
    ''' <summary>
    ''' Holds one of u, v, w or aa, or whatever integer 찼 reads from the server's eighth line; 쯵
    ''' turns it into display text.
    ''' </summary>
    Public 챆 As Integer 'Current LicIcense Status Code
    Public 찂 As String 'New Version
    Public 찪 As String 'New Version Message
    Public 찯 As String 'Download Path
    Public 챑 As Boolean '다운로드 성공 여부
    ''' <summary>
    ''' Starts at -1 and is later set from a mix of y, z, v and w; 채 stores it as cache item 5,
    ''' which 찖 tests for being above -1.
    ''' </summary>
    Public 쯩 As Integer '최근 체크 결과 값
    Public 쯪 As String
    Public 찎 As Date '최근 체크 시간
    ''' <summary>
    ''' Server message text, taken from the reply's colon-separated first line; 찬 shows it in a
    ''' message box and 챙 appends it to its log entry.
    ''' </summary>
    Public 쯨 As String
    ''' <summary>
    ''' Holds the Base64 cache text most recently written by 채 or read by 찖.
    ''' </summary>
    Public 찲 As String '파일 저장될 형식

    ''' <summary>
    ''' Clears the check results and server message so a new request in 찬 or 찦 never reports values
    ''' left over from an earlier call.
    ''' </summary>
    Private Function ResetCheckState() As Object
        챆 = 0
        쯩 = -1
        쯪 = a.l.찾()
        찎 = DateTime.MinValue
        쯨 = a.l.찾()
        Return True
    End Function

    ''' <summary>
    ''' Calls 챝 last so the fingerprint fields are filled before any cache comparison or server
    ''' request uses them.
    ''' </summary>
    Sub New()
        창 = a.l.찾()
        찧 = a.l.찾()
        쯥 = a.l.찾()
        찌 = a.l.찾()
        찐 = a.l.찾()
        챒 = a.l.찾()
        찫 = a.l.찾()
        찉 = a.l.챀()
        찆 = Global.찰.GtHelper.AppVersion()
        찱 = a.l.찾()
        쯶 = a.l.찾()

        챆 = 0
        쯩 = -1
        쯪 = a.l.찾()
        쯨 = a.l.찾()
        찲 = a.l.찾()
        챝()
    End Sub

    ''' <summary>
    ''' Maps 챆 to display text: 1 gives u's text, 2 v's, 0 w's, 3 aa's, and any other value, such as
    ''' -1, falls to the default text.
    ''' </summary>
    Public Function 쯵() As Object
        Dim statusText As String = a.l.찾()
        Select Case 챆
            Case u
                statusText = a.l.찢()
            Case v
                statusText = a.l.쯮()
            Case w
                statusText = a.l.찀()
            Case aa
                statusText = a.l.찜()
            Case Else
                statusText = a.l.챊()
        End Select
        Return statusText
    End Function

    Public Function 챙() As Object
        ' Any failing step, such as a missing table or column, is skipped and execution continues
        ' with the next statement.
        On Error Resume Next

        Dim values As New Dictionary(Of String, String)
        ' A fresh instance runs the constructor, so it already carries this machine's fingerprint
        ' before its key is set below.
        Dim profile As New 쯾

        values.Clear()

        ' Only acts when the import file exists at the session path; otherwise nothing happens.
        If IO.File.Exists(Global.찰.Glowny.Session.찢 & a.l.쯴()) Then
            Global.찰.Glowny.Log(a.l.쯽())

            values.Add(a.l.챠(), a.l.찾())
            values.Add(a.l.챞(), a.l.찾())
            values.Add(a.l.찡(), a.l.찾())
            values.Add(a.l.챌(), a.l.찾())

            Dim xmlDoc As New XmlDocument
            Dim data As New DataSet

            ' The XML document is loaded from the file by invoking a method named at run time.
            CallByName(xmlDoc, a.l.쯬(), CallType.Method, Global.찰.Glowny.Session.찢 & a.l.쯴())
            data.ReadXml(New XmlTextReader(New IO.StringReader(xmlDoc.DocumentElement.OuterXml)))

            ' Only the first row of the first table is read; four named columns are copied into
            ' the dictionary.
            values.Item(a.l.챠()) = data.Tables(0).Rows(0).Item(a.l.챠()).ToString
            values.Item(a.l.챞()) = data.Tables(0).Rows(0).Item(a.l.챞()).ToString
            values.Item(a.l.찡()) = data.Tables(0).Rows(0).Item(a.l.찡()).ToString
            values.Item(a.l.챌()) = data.Tables(0).Rows(0).Item(a.l.챌()).ToString

            profile.창 = values.Item(a.l.찡())

            ' The online check decides the outcome: on success the new profile writes its own
            ' cache and the import file is removed, on failure the file stays and the server
            ' message is logged.
            If profile.찶() = True Then
                profile.채()
                IO.File.Delete(Global.찰.Glowny.Session.찢 & a.l.쯴())
                Global.찰.Glowny.Log(a.l.쯼())
            Else
                Global.찰.Glowny.Log(a.l.쯻() & profile.쯨)
            End If
        End If
    End Function

    Public Function 챝() As Object
        On Error Resume Next

        쯥 = System.Environment.MachineName
        쯣 = GetWindowsKey()
        찌 = GetBoardKey()
        찐 = QueryWmi(a.l.찭(), a.l.찇())
        찫 = QueryWmi(a.l.찵(), a.l.찇())
        챒 = QueryWmi(a.l.찕(), a.l.쯵찰())

        ' Errors while reading registry or WMI are ignored, so a failed source leaves its field at
        ' whatever the helper returned.
        Return True
    End Function

    Public Function 채() As Object
        ' Order fixes the cache layout read by 찖: 0 key, 1 user id, 2 app name, 3 user name, 4
        ' email, 5 쯩, 6 찎, 7 쯪, 8–13 fingerprint.
        Dim items As New List(Of String)
        Dim sw As New IO.StringWriter()

        Dim ser As New System.Xml.Serialization.XmlSerializer(items.GetType())

        items.Add(창)
        items.Add(찧)
        items.Add(찉)
        items.Add(찱)
        items.Add(쯶)
        ' The Integer and Date are converted to strings as they are added, so 찖 must parse them
        ' back from text.
        items.Add(쯩)
        items.Add(찎)
        items.Add(쯪)
        'Windows Info
        items.Add(쯥)
        items.Add(쯣)
        items.Add(찌)
        items.Add(찐)
        items.Add(챒)
        items.Add(찫)

        ser.Serialize(sw, items)

        찲 = Encrypt(sw.ToString(), a.l.쯵쯵())

        ' Overwrites any existing cache file at the session path.
        IO.File.WriteAllText(Global.찰.Glowny.Session.찢 & a.l.쯵챙(), 찲)

        Return True
    End Function

    ''' <summary>
    ''' Missing or unreadable files, bad ciphertext and short lists all end in the empty Catch,
    ''' leaving 챆 as it was.
    ''' </summary>
    Public Function 찖() As Object
        Try
            찲 = IO.File.ReadAllText(Global.찰.Glowny.Session.찢 & a.l.쯵챙())

            If 찲.Length > 0 Then
                Dim decrypted As String = Decrypt(찲, a.l.쯵쯵())

                Dim settings As System.Xml.XmlReaderSettings
                settings = New System.Xml.XmlReaderSettings With {
                    .CheckCharacters = False
                }

                Dim ser As New System.Xml.Serialization.XmlSerializer(GetType(List(Of String)))
                Dim items As List(Of String)
                ' Character checking is off so control characters in the decrypted text do not
                ' stop deserialization.
                items = ser.Deserialize(XmlReader.Create(New IO.StringReader(decrypted), settings))

                창 = items(0)
                찧 = items(1)
                찱 = items(3)
                쯶 = items(4)
                쯪 = items(7)

                ' Counts how many of the six stored fingerprint entries equal the current machine
                ' values collected by 챝.
                Dim matches As Integer = 0
                If items(8) = 쯥 Then matches += 1
                If items(9) = 쯣 Then matches += 1
                If items(10) = 찌 Then matches += 1
                If items(11) = 찐 Then matches += 1
                If items(12) = 챒 Then matches += 1
                If items(13) = 찫 Then matches += 1

                ' Fewer than three matches, say two of six, marks the cache as belonging to
                ' another machine and returns without rewriting it.
                If matches < 3 Then
                    챆 = z
                    Return True
                End If

                ' A non-blank key with a non-empty user id is treated as a valid local license;
                ' otherwise it is invalid.
                If items(0).Trim.Length > 0 AndAlso items(1).Length > 0 Then
                    챆 = u
                Else
                    챆 = w
                End If

                '기체 분실  - 2019.05.27
                If items(0).Trim.Length = 0 And items(5) > -1 Then
                    챆 = aa
                    쯩 = y

                    If DateTime.Parse(items(6)) < DateTime.Now Then
                        챆 = z
                        쯩 = z
                    End If
                End If

                ' With three to five matches the cache is rewritten from the current fields, so
                ' the stored fingerprint follows small hardware changes.
                If matches < 6 Then
                    채()
                End If
            Else
                챆 = w
            End If
        Catch
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Reads the cache and returns True only when it leaves 챆 equal to u.
    ''' </summary>
    Public Function 쯿() As Object
        찖()

        If 챆 = u Then
            Return True
        End If

        Return False
    End Function

    '인터넷을 통한 라이선스 체크
    Public Function 찶() As Object
        ' Parsing an empty string yields a collection whose ToString produces a URL-encoded form
        ' body.
        Dim query As Collections.Specialized.NameValueCollection = HttpUtility.ParseQueryString(String.Empty)

        query.Add(a.l.쯵챝(), 찉)
        query.Add(a.l.찡(), 창)
        query.Add(a.l.쯵채(), 쯥)
        query.Add(a.l.쯵찖(), 쯣)
        query.Add(a.l.쯵쯿(), 찌)
        query.Add(a.l.쯵찶(), 찐)
        query.Add(a.l.쯵쯾(), 챒)
        query.Add(a.l.쯵찼(), 찫)

        Dim body As String = query.ToString()
        Dim response As String = PostRequest(a.l.쯵찬(), body)

        If response IsNot Nothing Then
            Dim lines() As String = response.Split(Chr(10))
            ' Here the second colon-separated field carries the result marker and the third
            ' carries either the user id or a message.
            Dim parts() As String = lines(0).Split(":")

            If parts(1) = a.l.쯵찦() Then
                찼()
                찧 = parts(2)
                챆 = u
                Return True
            Else
                쯨 = parts(2)
            End If
        End If

        Return False
    End Function

    '라이선스 이동처리 - 2019.05.25
    Public Function ab() As Object ' 취소처리시 기존의 라이센스를 삭제
        ' Releases this machine's license; unlike 찶 the user id is sent as well.
        Dim query As Collections.Specialized.NameValueCollection = HttpUtility.ParseQueryString(String.Empty)

        query.Add(a.l.쯵챝(), 찉)
        query.Add(a.l.찡(), 창)
        query.Add(a.l.쯵채(), 쯥)
        query.Add(a.l.쯵쯢(), 찧)
        query.Add(a.l.쯵찖(), 쯣)
        query.Add(a.l.쯵쯿(), 찌)
        query.Add(a.l.쯵찶(), 찐)
        query.Add(a.l.쯵쯾(), 챒)
        query.Add(a.l.쯵찼(), 찫)

        Dim body As String = query.ToString()
        Dim response As String = PostRequest(a.l.쯵챓(), body)

        If response IsNot Nothing Then
            Dim lines() As String = response.Split(Chr(10))
            Dim parts() As String = lines(0).Split(":")

            ' On success the key and id are cleared, status becomes invalid and the cache file is
            ' deleted, so the next 찖 cannot restore them.
            If parts(1) = a.l.쯵찦() Then
                창 = a.l.찾()
                찧 = a.l.찾()
                챆 = w

                IO.File.Delete(Global.찰.Glowny.Session.찢 & a.l.쯵챙())

                Return True
            ElseIf parts(1) = a.l.쯵챂() Then
                쯨 = parts(2)
                Return False
            End If
        End If

        Return False
    End Function

    Public Function 찼() As Object
        Dim query As Collections.Specialized.NameValueCollection = HttpUtility.ParseQueryString(String.Empty)

        query.Add(a.l.찡(), 창)
        query.Add(a.l.쯵채(), 쯥)
        query.Add(a.l.쯵쯢(), 찧)
        query.Add(a.l.쯵찖(), 쯣)
        query.Add(a.l.쯵쯿(), 찌)
        query.Add(a.l.쯵찶(), 찐)
        query.Add(a.l.쯵쯾(), 챒)
        query.Add(a.l.쯵찼(), 찫)

        Dim body As String = query.ToString()
        Dim response As String = PostRequest(a.l.쯵창(), body)

        If response IsNot Nothing Then
            Dim lines() As String = response.Split(Chr(10))

            If lines(0).Split(":")(1) = a.l.쯵찦() Then
                찛 = lines(2)
                쯸 = lines(3)
                찱 = lines(4)
                쯶 = lines(5)
                차 = lines(6)

                If lines.Count >= 8 AndAlso lines(7).ToString <> a.l.찾() Then
                    챆 = lines(7)
                End If
            End If

            ' Returns True for any reply, even when the marker did not match.
            Return True
        End If

        Return False
    End Function

    '처음 라이선스 등록
    Public Function 찬() As Object
        ' Check state is reset first so a message or result from an earlier request cannot appear
        ' in this one.
        ResetCheckState()

        Dim query As Collections.Specialized.NameValueCollection = HttpUtility.ParseQueryString(String.Empty)

        query.Add(a.l.쯵챝(), 찉)
        query.Add(a.l.쯵찧(), 찆)
        query.Add(a.l.찡(), 창)
        query.Add(a.l.쯵쯢(), 찧)
        query.Add(a.l.쯵채(), 쯥)
        query.Add(a.l.쯵찖(), 쯣)
        query.Add(a.l.쯵쯿(), 찌)
        query.Add(a.l.쯵찶(), 찐)
        query.Add(a.l.쯵쯾(), 챒)
        query.Add(a.l.쯵찼(), 찫)

        Dim body As String = query.ToString()
        Dim response As String = PostRequest(a.l.쯵쯥(), body)

        If response IsNot Nothing Then
            Dim lines() As String = response.Split(Chr(10))
            Dim parts() As String = lines(0).Split(":")
            ' Unlike 찶 and ab, registration reads its result code from the first colon field and
            ' any message from the second.
            Dim resultCode As String = parts(0)

            Select Case resultCode
                Case a.l.쯵찦()
                    챆 = u
                    Exit Select
                Case a.l.쯵쯣()
                    챆 = aa
                    쯩 = v
                    쯨 = parts(1)

                    ' The lost-device result is cached immediately, storing 쯩 = v in item 5.
                    Me.채()
                    Exit Select
                Case a.l.쯵찌()
                    챆 = aa
                    쯩 = y
                    Exit Select
                Case a.l.쯵찐()
                    챆 = v

                    쯨 = parts(1)
                    ' An expired registration removes the local cache so the old license is not
                    ' restored.
                    IO.File.Delete(Global.찰.Glowny.Session.찢 & a.l.쯵챙())
                    Exit Select
                Case Else
                    챆 = w
                    Exit Select
            End Select

            찂 = lines(2)
            찪 = lines(5)
            찯 = lines(4)
            챑 = CBool(lines(3))

            If 쯨.Length > 1 Then MsgBox(쯨, MsgBoxStyle.Exclamation)

            If 챑 Then Global.찰.Glowny.Log(a.l.쯵챒())

            Return True
        End If

        Return False
    End Function

    '라이선스 정보 조회
    Public Function 찦() As Object
        ' Looks up license state from the fingerprint alone, without a key.
        ResetCheckState()
        Dim query As Collections.Specialized.NameValueCollection = HttpUtility.ParseQueryString(String.Empty)

        query.Add(a.l.쯵챝(), 찉)
        query.Add(a.l.쯵채(), 쯥)
        query.Add(a.l.쯵찖(), 쯣)
        query.Add(a.l.쯵쯿(), 찌)
        query.Add(a.l.쯵찶(), 찐)
        query.Add(a.l.쯵쯾(), 챒)
        query.Add(a.l.쯵찼(), 찫)

        Dim body As String = query.ToString()
        Dim response As String = PostRequest(a.l.쯵찫(), body)

        If response <> a.l.찾() Then
            Dim lines As String() = response.Split(Chr(10))
            Dim resultCode As String = lines(0).Split(":")(0)

            ' A result code matching none of the cases leaves 쯩 at -1 from the reset.
            Select Case resultCode
                Case a.l.쯵찦()
                    쯩 = w
                    Exit Select
                Case a.l.쯵찉()
                    쯩 = v
                    Exit Select
                Case a.l.쯵찆()
                    쯩 = y
                    Exit Select
            End Select

            쯪 = lines(1)
            찎 = CDate(lines(2))

            Return True
        End If

        Return False
    End Function

    '나머지

    Private Function PostRequest(url As String, body As String) As Object
        ' This sets the protocol for the whole process, not only this request.
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
        Try
            Dim request As Net.HttpWebRequest = Net.HttpWebRequest.Create(url)

            Dim biData As Byte() = System.Text.Encoding.UTF8.GetBytes(body)

            request.UserAgent = a.l.쯵찱()
            request.Method = a.l.쯵쯶()
            request.ContentType = a.l.쯵찛()
            ' The length must be set before the request stream is opened; it is the UTF-8 byte
            ' count, not the character count.
            request.ContentLength = biData.Length

            Dim requestStream As IO.Stream = request.GetRequestStream()
            requestStream.Write(biData, 0, biData.Length)
            requestStream.Close()

            Dim stream As IO.Stream = CType(request.GetResponse(), Net.HttpWebResponse).GetResponseStream()
            Dim sr As New IO.StreamReader(stream)
            Dim responseText As String = sr.ReadToEnd()

            If responseText IsNot Nothing Then
                Return responseText
            End If
        Catch ex As Exception
            ' Any failure, including an HTTP error status, is logged and turned into Nothing,
            ' which every caller checks.
            Global.찰.Glowny.Log(a.l.쯵쯸() & ex.Message)
        End Try

        Return Nothing
    End Function

    '해당 PC의 ID
    Private Function GetWindowsKey() As Object
        Dim key As String = a.l.찾()

        Try
            Dim localMachine As Microsoft.Win32.RegistryKey
            ' The registry view follows the operating system's bitness, so a 32-bit process on
            ' 64-bit Windows still reads the 64-bit keys.
            If Environment.Is64BitOperatingSystem Then
                localMachine = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            Else
                localMachine = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
            End If

            ' Two binary values are tried as hex, then a plain value; later attempts run only
            ' while the key is still blank.
            key = BytesToHex(DirectCast(localMachine.OpenSubKey(a.l.쯵차()).GetValue(a.l.쯵챆()), Byte()))

            If key = a.l.찾() Or key = Nothing Then
                key = BytesToHex(DirectCast(localMachine.OpenSubKey(a.l.쯵차()).GetValue(a.l.쯵찂()), Byte()))
            End If

            If key = a.l.찾() Or key = Nothing Then
                key = localMachine.OpenSubKey(a.l.쯵차()).GetValue(a.l.쯵찪())
            End If
        Catch ex As Exception
            key = a.l.찾()
        End Try
        Return key
    End Function

    Private Function GetBoardKey() As Object
        Dim key As String = a.l.찾()

        Try
            Dim localMachine As Microsoft.Win32.RegistryKey
            If Environment.Is64BitOperatingSystem Then
                localMachine = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry64)
            Else
                localMachine = Microsoft.Win32.RegistryKey.OpenBaseKey(Microsoft.Win32.RegistryHive.LocalMachine, Microsoft.Win32.RegistryView.Registry32)
            End If

            ' The first attempt reads a plain value from another subkey; two binary values under
            ' the shared subkey follow as fallbacks.
            key = localMachine.OpenSubKey(a.l.쯵찯()).GetValue(a.l.쯵챑()).ToString()

            If key = a.l.찾() Or key = Nothing Then
                key = BytesToHex(DirectCast(localMachine.OpenSubKey(a.l.쯵차()).GetValue(a.l.쯵쯩()), Byte()))
            End If

            If key = a.l.찾() Or key = Nothing Then
                key = BytesToHex(DirectCast(localMachine.OpenSubKey(a.l.쯵차()).GetValue(a.l.쯵쯪()), Byte()))
            End If
        Catch ex As Exception
            key = a.l.찾()
        End Try
        Return key
    End Function

    Private Function QueryWmi(ByVal className As String, propertyName As String) As Object
        Try
            ' The format string receives the property name as {0} and the class name as {1}.
            Dim searcher As New ManagementObjectSearcher(String.Format(a.l.쯵찎(), propertyName, className))
            ' Only the first result is used; an empty result set throws and falls to the catch.
            Return searcher.Get.Cast(Of Object)()(0)(propertyName).ToString.Trim
        Catch ex As Exception
            Return a.l.찾()
        End Try
    End Function

    Private Function BytesToHex(bytes As Byte()) As String
        Dim builder As New System.Text.StringBuilder(bytes.Length * 2)
        For Each value As Byte In bytes
            ' Hex drops leading zeros, so bytes 0x0A and 0xFF give "AFF", not "0AFF"; the builder
            ' capacity is only a starting size.
            builder.Append(Hex(value))
        Next
        Return builder.ToString()
    End Function

    Private Function Encrypt(plainText As String, passphrase As String) As String
        Dim rijndael As System.Security.Cryptography.RijndaelManaged = New System.Security.Cryptography.RijndaelManaged()
        Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim keyBytes(31) As Byte
        Dim hash() As Byte = md5.ComputeHash(Text.Encoding.ASCII.GetBytes(passphrase))
        ' The 16-byte MD5 hash fills bytes 0–15, then a second copy at 15–30 overwrites byte 15
        ' with hash(0); byte 31 stays zero, giving a 32-byte key.
        Array.Copy(hash, 0, keyBytes, 0, 16)
        Array.Copy(hash, 0, keyBytes, 15, 16)
        rijndael.Key = keyBytes
        rijndael.Mode = System.Security.Cryptography.CipherMode.ECB
        Dim transform As System.Security.Cryptography.ICryptoTransform = rijndael.CreateEncryptor()
        ' ASCII encoding turns non-ASCII characters into question marks, so such text does not
        ' survive the round trip.
        Dim buffer() As Byte = Text.Encoding.ASCII.GetBytes(plainText)
        Return Convert.ToBase64String(transform.TransformFinalBlock(buffer, 0, buffer.Length))
    End Function

    ''' <summary>
    ''' Must mirror Encrypt exactly in key derivation, mode and encoding, or caches written by 채 can
    ''' no longer be read.
    ''' </summary>
    Private Function Decrypt(cipherText As String, passphrase As String) As String
        Dim rijndael As System.Security.Cryptography.RijndaelManaged = New System.Security.Cryptography.RijndaelManaged()
        Dim md5 As System.Security.Cryptography.MD5CryptoServiceProvider = New System.Security.Cryptography.MD5CryptoServiceProvider()
        Dim keyBytes(31) As Byte
        Dim hash() As Byte = md5.ComputeHash(Text.Encoding.ASCII.GetBytes(passphrase))
        Array.Copy(hash, 0, keyBytes, 0, 16)
        Array.Copy(hash, 0, keyBytes, 15, 16)
        rijndael.Key = keyBytes
        rijndael.Mode = System.Security.Cryptography.CipherMode.ECB
        Dim transform As System.Security.Cryptography.ICryptoTransform = rijndael.CreateDecryptor()
        Dim buffer() As Byte = Convert.FromBase64String(cipherText)
        Return Text.Encoding.ASCII.GetString(transform.TransformFinalBlock(buffer, 0, buffer.Length))
    End Function

End Class
