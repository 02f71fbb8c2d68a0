' Holds per-key definitions that pair a stored value in AppCore.Settings with an optional text
' file in the active profile folder, and reads, saves and restores them. Zaladuj fills Definicje
' and the sorted Znaczniki list according to one setting, and the shared constructor runs it once
' before any member is first used. Every other method looks its key up in Definicje, so an unknown
' key throws KeyNotFoundException. Pobierz falls back to Przywroc, which copies default files and
' values from the program's own folder.
Imports System.IO
Imports System.Reflection


Namespace VeltaZa
Public Class Ustawienia

    ''' <summary>
    ''' Each definition is a three-item array. Index 0 is a file name in the profile folder, or
    ''' empty for none; index 1 is passed out by Pobierz; index 2 is the description returned by
    ''' Opisy.
    ''' </summary>
    Public Shared Definicje As Dictionary(Of String, String())
    Public Shared Znaczniki As String()

    Shared Sub New()

        Zaladuj()

    End Sub

    ''' <summary>
    ''' Calling Zaladuj again rebuilds Definicje from scratch, so a change to the selecting setting
    ''' takes effect. Znaczniki is replaced only in the two matching branches, then sorted in place.
    ''' </summary>
    Public Shared Sub Zaladuj()

        Dim dict As New Dictionary(Of String, String())

        If AppCore.Settings(a.u.쮣쭖()) = a.u.쭪쮖() Then

            ' All entries in this branch share the same middle item.
            dict.Add(a.u.쮥쮃(), {a.u.쮨쮜(), a.u.쮥쮙(), a.u.쮨쭗()})
            dict.Add(a.u.쮥쮫(), {a.u.쮨쭌(), a.u.쮥쮙(), a.u.쮨쮗()})
            dict.Add(a.u.쮥쮔(), {a.u.쮨쮢(), a.u.쮥쮙(), a.u.쮨쭽()})
            dict.Add(a.u.쮥쭼(), {a.u.쮨쮇(), a.u.쮥쮙(), a.u.쮨쮐()})
            dict.Add(a.u.쮥쭧(), {a.u.쮨쭁(), a.u.쮥쮙(), a.u.쮨쭘()})
            dict.Add(a.u.쮥쬾(), {a.u.쮨쭸(), a.u.쮥쮙(), a.u.쮨쭰()})
            dict.Add(a.u.쮥쮋(), {a.u.쮨쭟(), a.u.쮥쮙(), a.u.쮨쮅()})
            dict.Add(a.u.쮥쮚(), {a.u.쮨쮞(), a.u.쮥쮙(), a.u.쮨쭲()})
            dict.Add(a.u.쮥쭏(), {a.u.쮨쮴(), a.u.쮥쮙(), a.u.쮨쮀()})

            Znaczniki = {a.u.쮯(), a.u.쮨쮁(), a.u.쮨쮛(), a.u.쭹쮰(), a.u.쭹쮂(), a.u.쮨쭕(), a.u.쮨쭭(), a.u.쮨쭬(), a.u.쮨쮊(), a.u.쮨쬽(), a.u.쮨쭞(), a.u.쮨쭝(), a.u.쮨쬸(), a.u.쮨쭺(), a.u.쮨쭃(), a.u.쮨쭅(), a.u.쮨쭤(), a.u.쮨쬿(), a.u.쮨쬷(), a.u.쮨쭻(), a.u.쮨쭖(), a.u.쮨쭦(), a.u.쮨쮆(), a.u.쮨쮉(), a.u.쮨쭳(), a.u.쮨쮡(), a.u.쭹쮵(), a.u.쮨쭆(), a.u.쮨쭐(), a.u.쮨쭥(), a.u.쮨쭄(), a.u.쮨쭔(), a.u.쮨쭍(), a.u.쮨쭵(), a.u.쮨쭈(), a.u.쮨쬻(), a.u.쮨쭚(), a.u.쮨쭢(), a.u.쮨쭯(), a.u.쮨쭮(), a.u.쮨쮪(), a.u.쮨쭜(), a.u.쮨쮖(), a.u.쬼쬶(), a.u.쬼쭡(), a.u.쬼쮣(), a.u.쬼쮤(), a.u.쬼쮠(), a.u.쬼쬹(), a.u.쬼쮥(), a.u.쬼쭙(), a.u.쬼쭹(), a.u.쬼쮭(), a.u.쬼쭪(), a.u.쬼쭇(), a.u.쬼쭫(), a.u.쬼쮮()}

        End If

        If AppCore.Settings(a.u.쮣쭖()) = a.u.쭇쭡() Then

            dict.Add(a.u.쮥쭶(), {a.u.쬼쮨(), a.u.쮥쮙(), a.u.쬼쬼()})

            Znaczniki = {a.u.쮯(), a.u.쬼쭴(), a.u.쬼쮘(), a.u.쮨쭥(), a.u.쮨쭄(), a.u.쮨쭔(), a.u.쮨쭍(), a.u.쮨쭵(), a.u.쮨쭈(), a.u.쮨쬻(), a.u.쮨쭚(), a.u.쬼쮥(), a.u.쬼쭙(), a.u.쬼쭹(), a.u.쬼쮭(), a.u.쬼쭪(), a.u.쬼쭇()}

        End If

        Definicje = dict
        Array.Sort(Znaczniki)

    End Sub

    ''' <summary>
    ''' Restores one key to its default. The default file is copied from the assembly folder over
    ''' the profile's copy, then a default value is read from an XML file in that same folder. Any
    ''' error shows a message box and returns False.
    ''' </summary>
    Public Shared Function Przywroc(ByVal klucz As String)

        Try

            Dim dokument As New Xml.XmlDocument
            Dim zestaw As New DataSet
            ' CodeBase is a file URI, so its directory is turned back into a local path through
            ' Uri.
            Dim sciezka = Path.GetDirectoryName(Assembly.GetExecutingAssembly.CodeBase)
            sciezka = New Uri(sciezka).LocalPath
            Dim definicja = Definicje(klucz)

            If IO.File.Exists(sciezka & a.u.쬼쮱() & definicja(0)) Then
                ' The old copy is deleted first because CopyFile without overwrite fails when the
                ' target already exists.
                If IO.File.Exists(AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0)) Then My.Computer.FileSystem.DeleteFile(AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0))
                My.Computer.FileSystem.CopyFile(sciezka & a.u.쬼쮱() & definicja(0), AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0))
            End If

            ' With no resolver, external references in the XML are not fetched during Load.
            dokument.XmlResolver = Nothing
            dokument.Load(sciezka & a.u.쮥쭢())

            zestaw.ReadXml(New Xml.XmlTextReader(New System.IO.StringReader(dokument.DocumentElement.OuterXml)))

            ' The value is the column named after klucz in the first row of one table. A missing
            ' table, row or column throws into the Catch.
            AppCore.Settings(a.u.쬼쭾() & klucz) = zestaw.Tables(a.u.쮥쮌()).Rows(0).Item(klucz).ToString

            AppCore.Config.Save(False)

        Catch ex As Exception

            MsgBox(a.u.쬼쮑() & ex.Message)

            Return False

        End Try

        Return True

    End Function

    ''' <summary>
    ''' Returns three entries: definicja(1), the saved value, and the file's text. The saved value
    ''' and the file text each fall back to the same fixed string when absent.
    ''' </summary>
    Public Shared Function Pobierz(ByVal klucz As String)

        Dim definicja = Definicje(klucz)
        Dim wynik As New Dictionary(Of String, String)

        wynik.Add(a.u.쬼쮍(), definicja(1))

        If AppCore.Settings.ContainsKey(a.u.쬼쭾() & klucz) Then
            wynik.Add(a.u.쮤쭠(), AppCore.Settings(a.u.쬼쭾() & klucz))
        Else
            wynik.Add(a.u.쮤쭠(), a.u.쮯())
        End If

        If definicja(0).Length > 0 Then
            If IO.File.Exists(AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0)) Then
                wynik.Add(a.u.쮤쭎(), IO.File.ReadAllText(AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0)))
            Else
                MsgBox(a.u.쬼쮙() & definicja(0) & a.u.쬼쮝(), MsgBoxStyle.Exclamation)
                ' A missing template file is restored from the defaults, and where that succeeds
                ' and the file is there the read is repeated.
                If Przywroc(klucz) AndAlso IO.File.Exists(AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0)) Then Return Pobierz(klucz)
            End If
        End If

        If wynik.ContainsKey(a.u.쮤쭎()) = False Then
            wynik.Add(a.u.쮤쭎(), a.u.쮯())
        End If

        Return wynik

    End Function

    ''' <summary>
    ''' Saves the value and the configuration before writing the file, so a failing write still
    ''' leaves the new value saved. A newline is appended to the text, and errors here are not
    ''' caught.
    ''' </summary>
    Public Shared Function Zapisz(ByVal klucz, ByVal wartosc, ByVal tresc)

        Dim definicja = Definicje(klucz)
        AppCore.Settings(a.u.쬼쭾() & klucz) = wartosc
        AppCore.Config.Save(False)

        If definicja(0).Length > 0 Then
            IO.File.WriteAllText(AppCore.Profiles.ProfileFolder & a.u.쬼쮱() & definicja(0), tresc + Environment.NewLine)
        End If

        Return True

    End Function

    ''' <summary>
    ''' Maps each key to its description, index 2 of its definition, in Definicje's enumeration
    ''' order.
    ''' </summary>
    Public Shared Function Opisy()

        Dim wynik As New Dictionary(Of String, String)

        For Each para In Definicje
            wynik.Add(para.Key, para.Value(2))
        Next

        Return wynik

    End Function

End Class
End Namespace
