''' <summary>
''' Checks that a newly created form has Tag True and a demo-version caption, that five named
''' settings read back with expected defaults, and that three Module1 payment fields hold matching
''' values.
''' </summary>
Public Class StartTest
    <Test>
    Public Sub Okno_pokazuje_licencje_i_wersje_a_ustawienia_maja_domyslne_wartosci()
        Dim F = NoweOkno()

        Assert.That(F.Tag, [Is].EqualTo(True))
        ' The pattern needs at least two dot-separated numbers after "ver.", so "ver.1.4" passes
        ' and "ver.1" alone fails.
        Assert.That(F.Text, Does.Match("^Import z XML do Optimy \[Wersja DEMO ver\.\d+(\.\d+)+\]$"))
        ' Each name goes to Rejestr_Odczytaj with False, and the five results are compared in the
        ' order listed.
        Assert.That({"Szukaj najpierw: <Nip/Akronim>", "Ustalona forma płatności do podmiany", "Podstawiana forma płatności",
                     "Forma płatności dla sprzedażowych faktur przelewowych", "Importuj paragony"}.Select(Function(N) JK_Bibliotekax_4.Rejestr_Odczytaj(N, False)),
                    [Is].EqualTo({"NIP", "gotówka", "gotówka MR", "przelew", "Nie"}))
        Assert.That({Module1.Forma_Platnosci, Module1.Forma_Platnosci_Ustalona, Module1.Forma_Platnosci_Sprzedaz_Przelewowe},
                    [Is].EqualTo({"gotówka", "gotówka MR", "przelew"}))
    End Sub
End Class
