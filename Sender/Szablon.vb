''' <summary>
''' Fills a text template through successive String.Replace calls that swap search strings for
''' values read from one DataRow. Dates share one format, amounts are rounded to two places, some
''' values are joined from several columns, and item listings come from
''' SelectDocument.BuildItemsQuery. WypelnijZPliku reads the template from a file under
''' Session.ProfileFolder and passes it in. An optional dictionary is applied last through the
''' two-argument Wypelnij, after every row-based substitution.
''' </summary>
Public Class Szablon
    Public Shared Function Wypelnij(tresc As String, wiersz As System.Data.DataRow, Optional slownik As System.Collections.Generic.Dictionary(Of String, String) = Nothing)
        ' A failing step, such as a missing column or DBNull passed to Date.Parse or Math.Round,
        ' is skipped and the next line runs, so that search string stays unreplaced.
        On Error Resume Next

        ' The current time uses the same format string as every date below, so all dates in the
        ' output look alike.
        tresc = tresc.Replace(a.l.쯿찐(), Now.ToString(a.l.쯿챒()))


        tresc = tresc.Replace(a.l.채쯼(), GtHelper.TranslateCode(wiersz(a.l.챖()), a.l.찾()))
        tresc = tresc.Replace(a.l.채쯻(), GtHelper.TranslateCode(wiersz(a.l.챖()), wiersz(a.l.쯵찤())))
        tresc = tresc.Replace(a.l.쯿찫(), GtHelper.TranslateName(wiersz(a.l.챖()), a.l.찾()))
        tresc = tresc.Replace(a.l.쯿찉(), GtHelper.TranslateName(wiersz(a.l.챖()), wiersz(a.l.쯵찤())))

        ' When the column is DBNull the search string is left in the text.
        If IsDBNull(wiersz(a.l.쯹())) = False Then
            tresc = tresc.Replace(a.l.쯿찆(), Date.Parse(wiersz(a.l.쯹())).ToString(a.l.쯿챒()))
        End If

        tresc = tresc.Replace(a.l.쯿찱, wiersz(a.l.찄()).ToString)
        tresc = tresc.Replace(a.l.쯿쯶, wiersz(a.l.챟()).ToString)
        tresc = tresc.Replace(a.l.쯿찛, wiersz(a.l.찅()).ToString)
        tresc = tresc.Replace(a.l.쯿쯸, wiersz(a.l.쯿차()).ToString)

        ' A value that parses as the number zero yields a fixed text, while any other value, a
        ' non-numeric one or DBNull takes a date from another column: "0" gives the fixed text,
        ' "5" or "abc" the date.
        If IsDBNull(wiersz(a.l.찳())) = False Then
            If Double.TryParse(wiersz(a.l.찳()).ToString(), 0) AndAlso CDbl(wiersz(a.l.찳()).ToString()) = 0 Then
                tresc = tresc.Replace(a.l.쯿챆(), a.l.쯿찂)
            Else
                tresc = tresc.Replace(a.l.쯿챆(), Date.Parse(wiersz(a.l.책())).ToString(a.l.쯿챒()))
            End If
        Else tresc = tresc.Replace(a.l.쯿챆(), Date.Parse(wiersz(a.l.책())).ToString(a.l.쯿챒()))
        End If
        tresc = tresc.Replace(a.l.쯿찪(), Date.Parse(wiersz(a.l.찘())).ToString(a.l.쯿챒()))
        ' Midpoints round away from zero, so 0.125 becomes 0.13 rather than 0.12; ToString then
        ' uses the current culture.
        tresc = tresc.Replace(a.l.쯿찯(), Math.Round(wiersz(a.l.챎()), 2, MidpointRounding.AwayFromZero).ToString)
        tresc = tresc.Replace(a.l.쯿쯩(), Math.Round(wiersz(a.l.찥()), 2, MidpointRounding.AwayFromZero).ToString)
        tresc = tresc.Replace(a.l.쯿쯪, Math.Round(wiersz(a.l.쯿찎()), 2, MidpointRounding.AwayFromZero).ToString)
        tresc = tresc.Replace(a.l.쯿쯨, Math.Round(wiersz(a.l.쯿찲()), 2, MidpointRounding.AwayFromZero).ToString)
        tresc = tresc.Replace(a.l.쯿챕, Math.Round(wiersz(a.l.쯿찷()), 2, MidpointRounding.AwayFromZero).ToString)
        tresc = tresc.Replace(a.l.쯿챍(), wiersz(a.l.찴()).ToString)
        tresc = tresc.Replace(a.l.쯿찁, wiersz(a.l.쯺()).ToString)
        tresc = tresc.Replace(a.l.쯿찓(), wiersz(a.l.쯿찈()).ToString)
        tresc = tresc.Replace(a.l.쯿챖(), wiersz(a.l.찻()).ToString)
        tresc = tresc.Replace(a.l.쯿찾(), wiersz(a.l.찃()).ToString)
        tresc = tresc.Replace(a.l.쯿챘(), wiersz(a.l.찿()).ToString)
        tresc = tresc.Replace(a.l.쯿찅(), wiersz(a.l.찳()).ToString)
        tresc = tresc.Replace(a.l.쯿찘(), wiersz(a.l.찠()).ToString)

        tresc = tresc.Replace(a.l.채찢(), wiersz(a.l.찝()).ToString)
        tresc = tresc.Replace(a.l.쯿찣(), wiersz(a.l.쯳()).ToString)

        ' The fixed text is used only when the two compared columns hold equal text and the third
        ' is numerically zero; every other case falls back to the column value.
        If wiersz(a.l.쯿찈()).ToString() = wiersz(a.l.찻()).ToString() Then
            If IsDBNull(wiersz(a.l.찳())) = False Then
                If Double.TryParse(wiersz(a.l.찳()).ToString(), 0) AndAlso CDbl(wiersz(a.l.찳()).ToString()) = 0 Then
                    tresc = tresc.Replace(a.l.쯿쯧(), a.l.쯿참)
                Else
                    tresc = tresc.Replace(a.l.쯿쯧(), wiersz(a.l.챡()).ToString)
                End If
            Else tresc = tresc.Replace(a.l.쯿쯧(), wiersz(a.l.챡()).ToString)
            End If
        Else tresc = tresc.Replace(a.l.쯿쯧(), wiersz(a.l.챡()).ToString)
        End If


        tresc = tresc.Replace(a.l.쯿챜(), wiersz(a.l.챝찶()).ToString)
        tresc = tresc.Replace(a.l.쯿챚(), wiersz(a.l.채쯵()).ToString)
        tresc = tresc.Replace(a.l.쯿찚(), wiersz(a.l.채찔()).ToString)
        tresc = tresc.Replace(a.l.쯿찍(), wiersz(a.l.쯵챇()).ToString)

        ' Joins two columns with a.l.찏 and appends the third, prefixed by a.l.쯿찤, only when its
        ' text differs from a.l.찾; the two similar replacements below follow the same pattern.
        tresc = tresc.Replace(a.l.쯿챏(), _
                        wiersz(a.l.쯿챉()).ToString & a.l.찏 & wiersz(a.l.쯿찙()).ToString & _
                        If(wiersz(a.l.쯿찏()).ToString <> a.l.찾, a.l.쯿찤 & wiersz(a.l.쯿찏()).ToString, a.l.찾))


        tresc = tresc.Replace(a.l.쯿쯲, wiersz(a.l.채찠()).ToString)
        tresc = tresc.Replace(a.l.쯿쯭, wiersz(a.l.채찝()).ToString)
        tresc = tresc.Replace(a.l.쯿쯱, wiersz(a.l.채찹()).ToString)

        tresc = tresc.Replace(a.l.쯿찺, wiersz(a.l.쯿찋()).ToString)
        tresc = tresc.Replace(a.l.쯿챗, wiersz(a.l.쯿챈()).ToString)
        tresc = tresc.Replace(a.l.쯿쯷, _
                        wiersz(a.l.쯿쯯()).ToString & a.l.찏 & wiersz(a.l.쯿찮()).ToString & _
                        If(wiersz(a.l.쯿쯰()).ToString <> a.l.찾, a.l.쯿찤 & wiersz(a.l.쯿쯰()).ToString, a.l.찾))

        tresc = tresc.Replace(a.l.쯿쯦, wiersz(a.l.쯿챇()).ToString)
        tresc = tresc.Replace(a.l.쯿챃, wiersz(a.l.쯿챋()).ToString)
        tresc = tresc.Replace(a.l.쯿찥, wiersz(a.l.쯿찞()).ToString)

        tresc = tresc.Replace(a.l.쯿쯤, wiersz(a.l.쯿챎()).ToString)
        tresc = tresc.Replace(a.l.쯿찴, wiersz(a.l.쯿쯺()).ToString)
        tresc = tresc.Replace(a.l.쯿찳, _
                        wiersz(a.l.쯿챡()).ToString & a.l.찏 & wiersz(a.l.쯿찊()).ToString & _
                        If(wiersz(a.l.쯿찻()).ToString <> a.l.찾, a.l.쯿찤 & wiersz(a.l.쯿찻()).ToString, a.l.찾))


        tresc = tresc.Replace(a.l.쯿찃, wiersz(a.l.쯿찿()).ToString)
        tresc = tresc.Replace(a.l.쯿챛, wiersz(a.l.쯿찑()).ToString)
        tresc = tresc.Replace(a.l.쯿쯫, wiersz(a.l.쯿책()).ToString)

        ' These must run before the next two: they turn their search strings into the ones the
        ' BuildItemsQuery results then replace, so either form in the template gets the same
        ' listing.
        tresc = tresc.Replace(a.l.쯿쯹, a.l.쯿찒())
        tresc = tresc.Replace(a.l.쯿쯳, a.l.쯿챟())

        tresc = tresc.Replace(a.l.쯿찒(), SelectDocument.BuildItemsQuery(wiersz(a.l.찈()), False))
        tresc = tresc.Replace(a.l.쯿챟(), SelectDocument.BuildItemsQuery(wiersz(a.l.찈()), True))


        If slownik IsNot Nothing Then tresc = Szablon.Wypelnij(tresc, slownik)

        Return tresc
    End Function

    ''' <summary>
    ''' Pairs are applied in enumeration order, each on the previous output, so a value containing a
    ''' later key is itself replaced.
    ''' </summary>
    Public Shared Function Wypelnij(tresc As String, slownik As Dictionary(Of String, String))
        For Each para In slownik
            tresc = tresc.Replace(para.Key, para.Value)
        Next
        Return tresc
    End Function

    ''' <summary>
    ''' The path is built the same way for the existence check and the read; the returned Object
    ''' holds a String, empty when the file is absent.
    ''' </summary>
    Public Shared Function WypelnijZPliku(plik As String, wiersz As System.Data.DataRow, Optional slownik As System.Collections.Generic.Dictionary(Of String, String) = Nothing) As Object
        Dim wynik As String = String.Empty
        ' A missing file is reported through Log and an empty string is returned.
        If System.IO.File.Exists(New Uri(Session.ProfileFolder & a.l.쯿찄() & plik).LocalPath) = True Then
            wynik = Szablon.Wypelnij(My.Computer.FileSystem.OpenTextFileReader(New Uri(Session.ProfileFolder & a.l.쯿찄() & plik).LocalPath).ReadToEnd(), wiersz, slownik)
        Else : Log(a.l.쯿챐() & plik)
        End If
        Return wynik
    End Function

End Class
