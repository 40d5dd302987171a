''' <summary>
''' Imports the sample ralmebex.xml, often with one element changed first, through Form1, then
''' checks the entries saved in the temporary company file and the text of the status window.
''' Importuj asserts that loading returns True before it clicks Zapisz, so a sample that does not
''' load fails the test at that point.
''' </summary>
Public Class ImportTest
    Private Firma As String

    <SetUp>
    Public Sub Nowa_firma()
        ' Each test gets a fresh copy of the starting company, and NowaFirma points OPTIMA_FIRMA
        ' at it, so entries saved by one test do not reach the next.
        Firma = NowaFirma()
    End Sub

    Private Sub Importuj(Dok As XDocument)
        Assert.That(Wczytaj(Dok), [Is].True)
        Okno().Button_Zapisz.PerformClick()
    End Sub

    Private Function VAT() As List(Of XElement)
        Return Zapisy(Firma, "VAT")
    End Function

    <Test>
    Public Sub Import_zapisuje_kontrahentow_i_dwa_pierwsze_wpisy_VAT()
        Importuj(Probka())

        Assert.That(Zapisy(Firma, "Kontrahent").Select(Function(K) K.@Akronim & "/" & K.@NipE),
                    [Is].EqualTo({"!NIEOKREŚLONY!/", "K001/5260250274", "K002/1234563218", "K004/"}))
        Assert.That(VAT().Select(Function(V) V.@Dokument & "/" & V.@Typ & "/" & V.@Rejestr & "/" & V.@Akronim & "/" & V.<FormaPlatnosci>.@Nazwa),
                    [Is].EqualTo({"FV/1/2026/2/SPRZ/K001/przelew", "FZ/7/1/ZAK/K001/przelew"}))
        ' 1234567890 fails SprawdzNIP: 6*1+5*2+7*3+2*4+3*5+4*6+5*7+6*8+7*9 = 230, and 230 mod 11 =
        ' 10, which is not the tenth digit 0; K001's 5260250274 gives 169 mod 11 = 4, which
        ' matches.
        Assert.That(Status(), Does.Contain("Błędny NIP: 1234567890"))
    End Sub

    <Test>
    Public Sub Ponowny_import_zglasza_duplikacje_i_nie_dodaje_kontrahentow()
        Importuj(Probka())
        Importuj(Probka())

        Assert.That(Status(), Does.Contain("duplikacja z dokumentem(ami): FV/1/2026"))
        Assert.That(VAT().Count, [Is].EqualTo(2))
        Assert.That(Zapisy(Firma, "Kontrahent").Count, [Is].EqualTo(4))
    End Sub

    <Test>
    Public Sub Gotowkowa_sprzedaz_zakup_z_odwrotnym_obciazeniem_i_kody_JPK()
        Dim Dok = Probka()
        Dok...<REJESTRY_SPRZEDAZY>...<TERMIN_ZAPLATY>.Single.Value = "2026-01-05"
        Dok...<REJESTRY_ZAKUPU>...<FORMA_PLATNOSCI>.Single.Value = "gotówka"
        Importuj(Dok)
        Dim Sprzedaz = VAT()(0)
        Dim Zakup = VAT()(1)

        Assert.That({Sprzedaz.<FormaPlatnosci>.@Nazwa, Sprzedaz.@KodyJPK}, [Is].EqualTo({"gotówka MR", "GTU_01;TP"}))
        Assert.That({Zakup.<FormaPlatnosci>.@Nazwa, Zakup.@Rodzaj}, [Is].EqualTo({"gotówka", "5"}))
        Assert.That(Zakup...<VATElement>.Select(Function(E) E.@Stawka & "/" & E.@Odliczenia & "/" & E.@Netto & "/" & E.@VAT),
                    [Is].EqualTo({"8/1/50/4", "0/0/200/0"}))
    End Sub

    <Test>
    Public Sub Zakup_z_forma_platnosci_spoza_firmy_nie_jest_zapisany()
        Dim Dok = Probka()
        Dok...<REJESTRY_ZAKUPU>...<FORMA_PLATNOSCI>.Single.Value = "karta"
        Importuj(Dok)

        Assert.That(Status(), Does.Contain("Błąd generowania zapisu VAT!"))
        Assert.That(VAT().Select(Function(V) V.@Dokument), [Is].EqualTo({"FV/1/2026"}))
    End Sub

    <Test>
    Public Sub Kontrahent_z_blednym_NIP_albo_bez_NIP_i_kodu_to_NIEOKRESLONY()
        Dim Dok = Probka()
        Dok...<KONTRAHENCI>.Single.Add(<KONTRAHENT><NAZWA_PELNA_1>Bez Kodu</NAZWA_PELNA_1></KONTRAHENT>)
        Dim Sprzedaz = Dok...<REJESTRY_SPRZEDAZY>.<REJESTR>.Single
        Sprzedaz.<CSK>.Single.Value = "K003"
        ' The entry is expected to keep this NIP without its dashes and the record's own name,
        ' under the !NIEOKREŚLONY! contractor.
        Sprzedaz.<NIP>.Single.Value = "123-456-78-90"
        Importuj(Dok)
        Dim V = VAT()(0)

        Assert.That(Status(), Does.Contain("Błąd dodawania kontrahenta (brak NIP-u): Bez Kodu"))
        Assert.That({V.@Akronim, V.@Nazwa1, V.@NipE}, [Is].EqualTo({"!NIEOKREŚLONY!", "Beta Zła Sp. z o.o.", "1234567890"}))
        Assert.That(Zapisy(Firma, "Kontrahent").Count, [Is].EqualTo(4))
    End Sub

    <Test>
    Public Sub Bez_importu_paragonow_pomija_wpis_bez_NIP_i_PESEL()
        Dim Dok = Probka()
        Dok...<REJESTRY_SPRZEDAZY>.Remove()
        Dok...<REJESTRY_ZAKUPU>.Remove()
        Dim Paragon = Dok...<REJESTRY_PAR>.<REJESTR>.Single
        Paragon.<NIP>.Remove()
        ' XElement's copy constructor makes a separate copy, so P/1 stays without a NIP or PESEL,
        ' while P/2 gets a PESEL.
        Dim Z_Peselem = New XElement(Paragon)
        Z_Peselem.<TRANSAKCJA>.Single.Value = "P/2"
        Z_Peselem.Add(<PESEL>80010112345</PESEL>)
        Paragon.Parent.Add(Z_Peselem)
        Importuj(Dok)

        Assert.That(Status(), Does.Contain("pomijam paragon: P/1"))
        Assert.That(VAT().Select(Function(V) V.@Dokument & "/" & V.@Pesel), [Is].EqualTo({"P/2/80010112345"}))
    End Sub

    <Test>
    Public Sub Nieudane_logowanie_niczego_nie_importuje()
        Dim Przed = File.ReadAllText(Firma)
        Wczytaj(Probka())
        Environment.SetEnvironmentVariable("OPTIMA_FIRMA", Firma & ".brak")
        Try
            Okno().Button_Zapisz.PerformClick()
        Finally
            Environment.SetEnvironmentVariable("OPTIMA_FIRMA", Firma)
        End Try

        Assert.That(Status(), Does.Contain("Błąd logowania do Optimy"))
        ' Comparing the whole file text shows that nothing was written.
        Assert.That(File.ReadAllText(Firma), [Is].EqualTo(Przed))
    End Sub
End Class
