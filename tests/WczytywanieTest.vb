''' <summary>
''' Loads sample XML through the form, then checks both grids, the export button, the status text
''' and the contractor and VAT-register collections in Module1. Most tests take a document from
''' Probka, change it with XML axis queries, and load it with Wczytaj. OtworzPlik goes the file
''' route instead. Results are read back from shared module state, so each assertion reflects the
''' most recent load.
''' </summary>
Public Class WczytywanieTest
    ''' <summary>
    ''' Reads one cell by row index and column name. DataGridView throws if the column name is not
    ''' in the grid.
    ''' </summary>
    Private Function Komorka(Siatka As DataGridView, Wiersz As Integer, Kolumna As String) As Object
        Return Siatka.Rows(Wiersz).Cells(Kolumna).Value
    End Function

    <Test>
    Public Sub Otwarty_plik_wypelnia_obie_siatki_i_wlacza_eksport()
        OtworzPlik(Path.Combine(Dane, "ralmebex.xml"))
        Dim F = Okno()

        Assert.That(F.DGV_Kontrahenci.Rows.Count, [Is].EqualTo(4))
        ' Code cells join the code and the NIP with vbCr, so the expected strings embed it.
        Assert.That(Komorka(F.DGV_Kontrahenci, 1, "DGV_Kontrahenci_Kod"), [Is].EqualTo("K002" & vbCr & "1234563218"))
        Assert.That(Komorka(F.DGV_Kontrahenci, 1, "DGV_Kontrahenci_Nazwa"), [Is].EqualTo("Jan Kowalski"))
        Assert.That(F.DGV_Dokumenty.Rows.Count, [Is].EqualTo(3))
        Assert.That({Komorka(F.DGV_Dokumenty, 0, "DGV_Dokumenty_Numer"), Komorka(F.DGV_Dokumenty, 0, "DGV_Dokumenty_Nazwa"),
                     Komorka(F.DGV_Dokumenty, 0, "DGV_Dokumenty_KwotaNetto"), Komorka(F.DGV_Dokumenty, 0, "DGV_Dokumenty_KwotaVAT")},
                    [Is].EqualTo({"FV/1/2026" & vbCr & "5260250274", "Przedsiębiorstwo Handlowo-Usługowe Alfa Spółka Jaw", 150.5, 27.04}))
        Assert.That(Komorka(F.DGV_Dokumenty, 2, "DGV_Dokumenty_Nazwa"), [Is].EqualTo("Jan Kowalski"))
        ' The caption counts must match the 4 contractor rows and 3 document rows asserted above.
        Assert.That(F.Button_Zapisz.Text, [Is].EqualTo("Rozpocznij eksport," & vbCrLf & "liczba kontrahentów: 4" & vbCrLf & "liczba dokumentów: 3"))
        Assert.That(F.Button_Zapisz.Enabled, [Is].True)
    End Sub

    <Test>
    Public Sub Anulowany_dialog_zostawia_siatki_i_dane()
        OtworzPlik(Path.Combine(Dane, "ralmebex.xml"))
        ' A Nothing path must leave the three documents and three VAT registers from the previous
        ' load untouched, with no error in the status.
        OtworzPlik(Nothing)

        Assert.That(Okno().DGV_Dokumenty.Rows.Count, [Is].EqualTo(3))
        Assert.That(Module1.JK_Rejestry.RejestryVAT.Count, [Is].EqualTo(3))
        Assert.That(Status(), Does.Not.Contain("Błąd"))
    End Sub

    <Test>
    Public Sub Bledy_pliku_zostawiaja_eksport_wylaczony()
        Dim Plik = Path.GetTempFileName()
        ' Text that is not well-formed XML must produce the XML structure error and keep export
        ' disabled.
        File.WriteAllText(Plik, "to nie jest <XML")
        OtworzPlik(Plik)
        Assert.That(Status(), Does.Contain("Błąd struktury XML"))
        Assert.That(Okno().Button_Zapisz.Enabled, [Is].False)

        Dim Dok = Probka()
        ' Points the single receipt register at an unknown contractor code, which must be reported
        ' together with transaction P/1.
        Dok...<REJESTRY_PAR>...<CSK>.Single.Value = "K999"
        Dok.Save(Plik)
        OtworzPlik(Plik)
        Assert.That(Status(), Does.Contain("Brak kontrahenta: K999" & vbLf & "TRANSAKCJA: P/1"))
        Assert.That(Okno().Button_Zapisz.Enabled, [Is].False)
        ' Loading the same document directly also reports failure.
        Assert.That(Wczytaj(Dok), [Is].False)
    End Sub

    <Test>
    Public Sub Kontrahenci_NIP_bez_kresek_i_spacji_nazwa_do_50_znakow_detalista_Tak()
        Dim Dok = Probka()
        ' The extra name on the second contractor is expected to surface as its NAZWA2, while the
        ' ADRES one goes to the first contractor.
        Dok...<KONTRAHENT>(1).Add(<NAZWA_PELNA_2>Sklep Pod Lipą</NAZWA_PELNA_2>)
        Dok...<ADRES>.Single.Add(<NAZWA2>Oddział Kraków</NAZWA2>)
        Wczytaj(Dok)
        Dim K = Module1.JK_Kontrahenci.Kontrahenci

        ' The fourth contractor has no NIP, and the last two have no FINALNY value.
        Assert.That(K.Select(Function(E) E.ADRESY(0).NIP), [Is].EqualTo({"5260250274", "1234563218", "1234567890", Nothing}))
        ' The full name is expected cut to its first 50 characters.
        Assert.That(K(0).ADRESY(0).NAZWA1, [Is].EqualTo(Left("Przedsiębiorstwo Handlowo-Usługowe Alfa Spółka Jawna z Krakowa", 50)))
        Assert.That(K.Select(Function(E) E.FINALNY), [Is].EqualTo({"Nie", "Tak", Nothing, Nothing}))
        Assert.That({K(0).ADRESY(0).NAZWA2, K(1).ADRESY(0).NAZWA2}, [Is].EqualTo({"Oddział Kraków", "Sklep Pod Lipą"}))
    End Sub

    <Test>
    Public Sub Paragon_opis_z_paragonow_jedna_kwota_w_polach_SYS_i_pominiety_duplikat()
        Dim Dok = Probka()
        Dim Paragon = Dok...<REJESTRY_PAR>.<REJESTR>.Single
        ' An identical copy of the receipt is expected to be skipped, while the copy with net
        ' 13.50 is kept. That gives registers of 12.5 and 13.5.
        Paragon.Parent.Add(New XElement(Paragon))
        Dim Inna_Kwota = New XElement(Paragon)
        Inna_Kwota...<KWOTA_NETTO>.Single.Value = "13.50"
        Paragon.Parent.Add(Inna_Kwota)
        Wczytaj(Dok)
        Dim Paragony = Module1.JK_Rejestry.RejestryVAT.Where(Function(R) R.Czy_Sprzedaz_Paragony).ToList

        Assert.That(Paragony.Select(Function(R) R.SumaNettoSYS), [Is].EqualTo({12.5, 13.5}))
        ' OPIS holds one entry per receipt, each ending in vbCrLf.
        Assert.That(Paragony(0).OPIS, [Is].EqualTo("Par.:17;D.:2026-01-05;" & vbCrLf & "Par.:18;D.VAT:2026-01-05;" & vbCrLf))
        Dim P = Paragony(0).PozycjeVAT.Single
        Assert.That({P.NETTO, P.NETTO_SYS, P.NETTO_SYS2, P.VAT, P.VAT_SYS, P.VAT_SYS2}, [Is].EqualTo({12.5, 12.5, 12.5, 2.88, 2.88, 2.88}))
        Assert.That({P.STAWKA_VAT, Paragony(0).SumaVATSYS}, [Is].EqualTo({23, 2.88}))
        Assert.That(P.STATUS_VAT, [Is].EqualTo("opodatkowana"))
    End Sub

    <Test>
    Public Sub Sumy_sprzedazy_i_zakupu_stawka_RR_i_kody_JPK()
        Wczytaj(Probka())
        ' Index 0 is the sales register and index 1 the purchase register, in load order.
        Dim Sprzedaz = Module1.JK_Rejestry.RejestryVAT(0)
        Dim Zakup = Module1.JK_Rejestry.RejestryVAT(1)

        Assert.That({Sprzedaz.SumaNettoSYS, Sprzedaz.SumaVATSYS, Zakup.SumaNettoSYS, Zakup.SumaVATSYS}, [Is].EqualTo({150.5, 27.04, 51, 4.08}))
        ' The purchase register holds two positions, at rates 8 and 23, whose totals are 51 net
        ' and 4.08 VAT.
        Assert.That(Zakup.PozycjeVAT.Select(Function(P) P.STAWKA_VAT), [Is].EqualTo({8, 23}))
        Assert.That(Sprzedaz.Atrybuty_GTU.Select(Function(G) G.kod.ToString), [Is].EqualTo({"GTU_01", "TP"}))
        Assert.That(Zakup.NrKSeF, [Is].EqualTo("5260250274-20260102-ABCDEF-12"))
    End Sub
End Class
