''' <summary>
''' Dictionary whose shadowing indexer returns the default value for a missing key instead of
''' throwing, but only when called through this type, while Usun ignores absent keys and Dodaj
''' throws on duplicates as Add does.
''' </summary>
Public Class KolejkaSlownikow(Of TKey, TValue)
    Inherits System.Collections.Generic.Dictionary(Of TKey, TValue)

    Public Sub Dodaj(klucz As TKey, wartosc As TValue)
        MyBase.Add(klucz, wartosc)
    End Sub

    Public Sub Usun(klucz As TKey)
        If MyBase.ContainsKey(klucz) = True Then
            MyBase.Remove(klucz)
        End If
    End Sub

    Default Public Shadows Property Item(ByVal klucz As TKey) As TValue
        Get
            Dim wartosc As TValue : If MyBase.TryGetValue(klucz, wartosc) = True Then Return wartosc
            Return CType(Nothing, TValue)
        End Get
        Set(value As TValue)
            If value Is Nothing Then : MyBase.Item(klucz) = CType(Nothing, TValue)
            Else : MyBase.Item(klucz) = value
            End If
        End Set
    End Property

End Class
