''' <summary>
''' Saves two settings through the configuration dialog opened from the options menu, restarts Form1
''' and imports, checking that the dialog first showed the current values and that the saved payment
''' form reaches the program and the saved entries. The values of every registered setting are read
''' first and written back in the Finally block.
''' </summary>
Public Class KonfiguracjaTest
    <Test>
    Public Sub Wartosci_zapisane_w_Form2_czytaja_Form1_Load_i_import()
        Dim Nazwy = JK_Bibliotekax_4.MyApp_Par_Dodatkowe.Lista.Select(Function(P) P.Nazwa).ToArray
        Dim Stare = Nazwy.Select(Function(N) JK_Bibliotekax_4.Rejestr_Odczytaj(N, False)).ToArray
        Dim Pola As String() = Nothing
        Try
            PodczasDialogu(Sub() Okno()._Form_Opcje.Items(0).PerformClick(),
                           Sub(Dialog)
                               Pola = Kontrolki(Dialog).Where(Function(K) TypeOf K Is TextBox Or TypeOf K Is ComboBox).Select(Function(K) K.Text).ToArray
                               Dialog.Controls.Find("Podstawiana forma płatności", True).Single.Text = "gotówka"
                               Dialog.Controls.Find("Importuj paragony", True).Single.Text = "Tak"
                               Kliknij(Dialog, "Zapisz")
                           End Sub)
            ' A new Form1, so its Load reads the settings that were just saved.
            NoweOkno()
            Dim Firma = NowaFirma()
            Dim Dok = Probka()
            Dok...<REJESTRY_SPRZEDAZY>...<TERMIN_ZAPLATY>.Single.Value = "2026-01-05"
            Dok...<REJESTRY_ZAKUPU>.Remove()
            Dok...<REJESTRY_PAR>...<NIP>.Remove()
            Wczytaj(Dok)
            Okno().Button_Zapisz.PerformClick()

            Assert.That(Pola, [Is].EqualTo({"Nip", "gotówka", "gotówka MR", "przelew", "Nie"}))
            Assert.That(Module1.Forma_Platnosci_Ustalona, [Is].EqualTo("gotówka"))
            Assert.That(Zapisy(Firma, "VAT").Select(Function(V) V.@Dokument & "/" & V.<FormaPlatnosci>.@Nazwa),
                        [Is].EqualTo({"FV/1/2026/gotówka", "P/1/gotówka"}))
        Finally
            For I = 0 To Nazwy.Length - 1
                JK_Bibliotekax_4.Rejestr_Zapisz(Nazwy(I), Stare(I), False)
            Next
            ' Recreated again after restoring, so later tests start from the old settings.
            NoweOkno()
        End Try
    End Sub
End Class
