' Stand-in for the Optima program's object API (namespace CDNRVAT): VAT register entries, written
' into the company file of CDNBase when their session is saved.
Namespace CDNRVAT

    Public Class RejestryVat
        Friend Sesja As CDNBase.Session

        Public Function AddNew() As VAT
            Dim Nowy As New VAT With {.Sesja = Sesja}
            Sesja.Nowe.Add(Nowy)
            Return Nowy
        End Function
    End Class

    Public Class VAT
        Friend Sesja As CDNBase.Session

        Public Akronim As String
        Public Nazwa1 As String
        Public NipE As String
        Public Pesel As String
        Public Dokument As String
        Public JPK_FA As Integer
        Public Typ As Integer
        Public Rejestr As String
        Public DataZap As Date
        Public DataOpe As Date
        Public DataWys As Date
        Public Termin As Date
        Public Korekta As Integer
        Public KorektaDo As String
        Public NrKSeF As String
        Public KSeFDataPrzyjecia As Date
        Public Rodzaj As Integer
        Public FormaPlatnosci As CDNHeal.FormaPlatnosci
        Public KodyJPK As String
        Public Elementy As New VATElementy

        ''' <summary>
        ''' Copies the contractor's code, name and NIP into the entry.
        ''' </summary>
        Public WriteOnly Property Podmiot As CDNHeal.Kontrahent
            Set(Kontrahent As CDNHeal.Kontrahent)
                Akronim = Kontrahent.Akronim
                Nazwa1 = Kontrahent.Nazwa1
                NipE = Kontrahent.NipE
            End Set
        End Property

        Public Sub DodajKodJPKV7Bezwarunkowo(Kod As String)
            KodyJPK = If(KodyJPK Is Nothing, Kod, KodyJPK & ";" & Kod)
        End Sub

        ''' <summary>
        ''' "" when no saved entry has this Dokument for this contractor, else their numbers.
        ''' </summary>
        Public Function SprawdzDuplikatVATEx(Tryb As Integer) As String
            Return String.Join(", ", From E In XDocument.Load(Sesja.Plik).Root.Element("RejestryVat").Elements
                                     Where E.@Dokument = Dokument AndAlso E.@Akronim = Akronim
                                     Select E.@Dokument)
        End Function
    End Class

    Public Class VATElementy
        Inherits List(Of VATElement)

        Public Function AddNew() As VATElement
            Dim Nowy As New VATElement
            Add(Nowy)
            Return Nowy
        End Function
    End Class

    Public Class VATElement
        Public Stawka As Double
        Public Odliczenia As Integer
        Public RodzajZakupu As Integer
        Public Netto As Double
        Public VAT As Double
    End Class

End Namespace
