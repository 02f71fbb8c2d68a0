' Stand-in for the ERP's COM objects (InsERT), which are not on this machine. It is not the ERP:
' it holds only the members the programs call, each doing the plainest thing its name says.
Imports System.IO

Namespace InsERT

    ''' <summary>
    ''' Uruchom ignores every connection setting and at once returns a new Subiekt, and the print
    ''' methods write the document id as plain text, not the PDF their type argument names.
    ''' </summary>
    Public Enum ProduktEnum
        gtaProduktSubiekt = 1
    End Enum

    Public Enum AutentykacjaEnum
        gtaAutentykacjaWindows = 1
        gtaAutentykacjaMieszana = 2
    End Enum

    Public Enum TypPlikuEnum
        gtaTypPlikuPDF = 1
    End Enum

    Public Interface _GT
        Function Uruchom(tryb As Integer, opcje As Integer) As Object
    End Interface

    ''' <summary>The connection settings; Uruchom logs in and gives the application object.</summary>
    Public Class GT
        Implements _GT
        Public Property Produkt As ProduktEnum
        Public Property Serwer As String
        Public Property Baza As String
        Public Property Autentykacja As AutentykacjaEnum
        Public Property Uzytkownik As String
        Public Property UzytkownikHaslo As String
        Public Property [Operator] As String
        Public Property OperatorHaslo As String

        Public Function Uruchom(tryb As Integer, opcje As Integer) As Object Implements _GT.Uruchom
            Return New Subiekt()
        End Function
    End Class

    Public Class Dodatki
        Public Function Szyfruj(tekst As String) As String
            Return Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(tekst))
        End Function
    End Class

    Public Class Subiekt
        Public ReadOnly Property SuDokumentyManager As New SuDokumentyManager()
    End Class

    Public Class Navireo
        Inherits Subiekt
    End Class

    Public Class SuDokumentyManager
        Public Function Wczytaj(id As Integer) As SuDokument
            Return New SuDokument(id)
        End Function
    End Class

    Public Class SuDokument
        Public ReadOnly Property Identyfikator As Integer

        Public Sub New(id As Integer)
            Identyfikator = id
        End Sub

        Public Sub DrukujDoPliku(plik As String, typ As TypPlikuEnum)
            File.WriteAllText(plik, Identyfikator.ToString())
        End Sub

        Public Sub DrukujDoPlikuWgWzorca(wzorzec As Integer, plik As String, typ As TypPlikuEnum)
            File.WriteAllText(plik, Identyfikator & " " & wzorzec)
        End Sub

        Public Sub Zamknij()
        End Sub
    End Class

    Public Class SuDokumentyKolekcja
        Inherits List(Of SuDokument)

        Public Sub ZapiszDoPliku(plik As String, dolacz As Boolean, haslo As String)
            File.WriteAllLines(plik, ConvertAll(Function(d) d.Identyfikator.ToString()))
        End Sub
    End Class

End Namespace
