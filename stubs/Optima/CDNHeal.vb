' Stand-in for the Optima program's object API (namespace CDNHeal): the company's contractors and
' payment forms, read from and added to the company file of CDNBase.
Namespace CDNHeal

    Public Class Kontrahent
        Public Akronim As String
        Public NipE As String
        Public KrajISO As String
        Public Finalny As Integer
        Public Nazwa1 As String
        Public Nazwa2 As String
        Public Nazwa3 As String
        Public Pesel As String
        Public Regon As String
        Public Telefon As String
        Public Telefon2 As String
        Public Adres As New AdresKontrahenta

        Public ReadOnly Property NumerNIP As New NumerNIP
    End Class

    Public Class AdresKontrahenta
        Public Dodatkowe As String
        Public Ulica As String
        Public NrDomu As String
        Public NrLokalu As String
        Public KodPocztowyZKreska As String
        Public Miasto As String
        Public Kraj As String
    End Class

    Public Class NumerNIP
        ''' <summary>
        ''' 0 when Nip is not ten digits whose weighted sum (6 5 7 2 3 4 5 6 7) modulo 11 is the
        ''' tenth; 1 for a valid or an empty one. The prefix is not checked.
        ''' </summary>
        Public Function SprawdzNIP(Prefiks As String, Nip As String) As Integer
            If Nip = "" Then Return 1
            If Not Nip Like "##########" Then Return 0
            Dim Wagi = {6, 5, 7, 2, 3, 4, 5, 6, 7}
            Dim Suma = Enumerable.Range(0, 9).Sum(Function(I) Wagi(I) * Val(Nip(I)))
            Return If(Suma Mod 11 = Val(Nip(9)), 1, 0)
        End Function
    End Class

    ''' <summary>
    ''' The company's objects of one kind, found by a filter such as Knt_Kod='K001'.
    ''' </summary>
    Public Class Kolekcja(Of T As New)
        Friend Sesja As CDNBase.Session

        Public Function Item(Filtr As String) As T
            Return CDNBase.Firma.ZXml(CDNBase.Firma.Znajdz(Sesja.Plik, GetType(T).Name, Filtr), New T)
        End Function
    End Class

    Public Class Kontrahenci
        Inherits Kolekcja(Of Kontrahent)

        Public Function AddNew() As Kontrahent
            Dim Nowy As New Kontrahent
            Sesja.Nowe.Add(Nowy)
            Return Nowy
        End Function
    End Class

    Public Class FormaPlatnosci
        Public Nazwa As String
    End Class

    Public Class FormyPlatnosci
        Inherits Kolekcja(Of FormaPlatnosci)
    End Class

End Namespace
