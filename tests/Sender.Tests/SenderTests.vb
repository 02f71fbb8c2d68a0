Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports Xunit
Imports 찰

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A folder of its own for the sender's data, and the sender's Main run in this process.</summary>
Module Sandbox
    ''' <summary>
    ''' The module initialises on its first use, so MakeRoot points RunSession.Root at a new
    ''' temporary folder before any sender code reads it.
    ''' </summary>
    Public ReadOnly Root As String = MakeRoot()

    Private Function MakeRoot() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "sender-tests-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        RunSession.Root = folder
        Return folder
    End Function

    Public Function NewProfile(settings As Dictionary(Of String, String)) As String
        ' "p" plus eight hex digits of a new Guid, so tests do not share a profile.
        Dim name As String = "p" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim file As String = RunSession.SettingsFile(name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Writes one Key=Value line per entry; "extra" with "a=b" becomes "extra=a=b", which the
        ' run test expects to read back as "a=b".
        IO.File.WriteAllLines(file, settings.Select(Function(p) p.Key & "=" & p.Value))
        Return name
    End Function

    ''' <summary>
    ''' Main's console output is captured, and Finally restores the old writer even when Main
    ''' throws.
    ''' </summary>
    Public Function RunMain(ParamArray args As String()) As String
        Dim output As New StringWriter()
        Dim before As TextWriter = Console.Out
        Console.SetOut(output)
        Try
            Glowny.Main(args)
        Finally
            Console.SetOut(before)
        End Try
        Return output.ToString()
    End Function
End Module

''' <summary>Each test class starts in the sandbox, before the sender's module first runs.</summary>
Public MustInherit Class InSandbox
    ''' <summary>
    ''' Reading Root forces the sandbox module to initialise before the test body touches the
    ''' sender.
    ''' </summary>
    Sub New()
        Assert.NotNull(Sandbox.Root)
    End Sub
End Class

Public Class SenderJobs
    Inherits InSandbox

    <Fact>
    Public Sub NoArgumentShowsVersionUsageAndDemoNotice()
        ' Both the empty argument list and a single argument take the usage path.
        For Each args As String() In {New String() {}, New String() {"one"}}
            Dim output As String = RunMain(args)
            Assert.Contains(GetType(RunSession).Assembly.GetName().Version.ToString(), output)
            Assert.Contains(a.l.챝챉, output)
            Assert.Contains(a.l.챝찤, output)
        Next
    End Sub

    <Fact>
    Public Sub EncodePrintsTheTextEncryptedByCrypto()
        Dim encoded As String = RunMain(a.l.챝쯲, "tajne haslo").Trim()
        Assert.NotEqual("tajne haslo", encoded)
        Assert.Equal("tajne haslo", New Crypto().Decrypt(encoded))
        ' Polish letters check that non-ASCII text survives the round trip. Empty input prints
        ' nothing at all, not even a newline, since that output is not trimmed.
        Assert.Equal("zażółć gęślą", New Crypto().Decrypt(RunMain(a.l.챝쯲, "zażółć gęślą").Trim()))
        Assert.Equal("", RunMain(a.l.챝쯲, ""))
    End Sub

    <Fact>
    Public Sub RunLoadsTheProfileLogsAndEndsAtTheDatabase()
        Dim name As String = NewProfile(New Dictionary(Of String, String) From {
            {a.l.쯵찄, "True"}, {a.l.쯵챟, "server"}, {a.l.쯵찠, "base"}, {"extra", "a=b"}})
        RunMain(a.l.챝쯭, name)
        Assert.True(Glowny.DemoMode)
        Assert.Equal("a=b", Glowny.Config.Item("extra"))
        Dim log As String = Path.Combine(RunSession.ProfilesFolder(), name, a.l.채찓)
        ' The session line, then the error that the missing database ends the run with.
        Assert.Equal(2, File.ReadAllLines(log).Length)
        Assert.True(Directory.Exists(Path.Combine(RunSession.ProfilesFolder(), name, "output")))
    End Sub

    <Fact>
    Public Sub RunRefusesAProfileThatDoesNotExist()
        ' Config is cleared first, so its staying empty shows that nothing was loaded, and no
        ' profile folder is created for the missing name.
        Glowny.Config.Clear()
        Assert.Equal("", RunMain(a.l.챝쯭, "nosuch"))
        Assert.Empty(Glowny.Config)
        Assert.False(Directory.Exists(Path.Combine(RunSession.ProfilesFolder(), "nosuch")))
    End Sub
End Class
