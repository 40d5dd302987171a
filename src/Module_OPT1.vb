' Transfers contractors and VAT register entries, already loaded into JK_Kontrahenci and
' JK_Rejestry, into the accounting system through session objects from JK_OPT_Login.
' Dodaj_Kontrahentow makes sure each loaded contractor exists. It looks each one up by normalised
' NIP or by code and creates it when the lookup fails. Dodaj_Vat_Sprzedaz builds one VAT record
' per entry, resolving or creating its contractor the same way, and fills in dates, payment form,
' JPK codes and rate lines; it saves only when the duplicate check finds nothing. Both routines
' reassign the shared JK_OPT_Sesja, and progress and errors go to Form_Status_Dodaj_Opis and
' Form1's status label.
Imports System.Reflection
Imports System.Data.SqlClient
Imports JK_Bibliotekax_4

Imports JK_Bibliotekax_4.JK_Rejestry


Module Module_OPT1
    Public GenerujDokumenty_BLAD As Boolean = False
    Public JK_Progres As New JK_Progress

    Public _load As Boolean = True

    Public _Nip_Nieokreslony As String = ""
    Public tbl_Faktury As New ArrayList
    Public liczba_faktur As Int32 = 0
    Public demo As Boolean = True

    ''' <summary>
    ''' Declared without an As clause, so the field is typed Object.
    ''' </summary>
    Public Podmioty
    ' -----------------------------------------------------------------------------------------------------------------------------------------------------
    Sub Dodaj_Kontrahentow()
        ' Opens the session used by the lookups in the loop; it is replaced again after every
        ' contractor that has to be created.
        JK_OPT_Sesja = JK_OPT_Login.CreateSession()

        ' naciąganie kontrahentów
        For Each kontr As _KONTRAHENT In JK_Kontrahenci.Kontrahenci
            Dim Kontrahent As CDNHeal.Kontrahent
            Try
                ' A non-blank NIP on the first address takes precedence; otherwise the contractor
                ' is matched by AKRONIM. Spaces and hyphens are stripped and single quotes doubled
                ' so the value fits the quoted filter, e.g. "123-456 78 90" becomes
                ' Knt_Nip='1234567890'.
                If Not IsNothing(kontr.ADRESY(0).NIP) AndAlso kontr.ADRESY(0).NIP.Trim <> "" Then
                    Kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Nip='" & kontr.ADRESY(0).NIP.Replace(" ", "").Replace("-", "").Trim.Replace("'", "''") & "'") '  wg NIP-u

                Else
                    Kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & kontr.AKRONIM.Trim.Replace("'", "''") & "'") '  wg kodu

                End If
                oo()
            Catch Ex As Exception
                ' Any exception in the Try block is handled as a missing contractor: it is created
                ' from the loaded data with JK_OPT_Dodaj_KNT, and a new session replaces the
                ' current one before the next item.
                oo()
                Kontrahent = JK_OPT_Dodaj_KNT(kontr)
                JK_OPT_Sesja = JK_OPT_Login.CreateSession()

            End Try
        Next

    End Sub
    ' -----------------------------------------------------------------------------------------------------------------------------------------------------
    Sub Dodaj_Vat_Sprzedaz(licznik As Int32)
        ' Receipt import is on only when the stored value, trimmed and upper-cased, equals "TAK";
        ' any other value turns it off.
        Dim Importuj_Paragony As Boolean = Rejestr_Odczytaj("Importuj paragony", False).ToString.Trim.ToUpper = "TAK"

        If JK_Rejestry.RejestryVAT.Count > 0 Then

            ' liczba is the total shown in every "(n z liczba)" progress message, and it includes
            ' entries that end up skipped.
            Dim liczba As Int32 = JK_Rejestry.RejestryVAT.Count
            Form_Status_Dodaj_Opis(IIf(_Czy_Wersja_Demo, "#C", "") & "Liczba dokumentów do przeniesienia: " & liczba & IIf(_Czy_Wersja_Demo, " - wersja DEMO przenosi max 10 dokumentów.", ""), False, "", False, False)

            For Each rejestr_vat As _RejestrVAT In JK_Rejestry.RejestryVAT


                ' licznik is passed by value, so the caller's variable is unchanged; numbering
                ' continues from the value passed in, and skipped entries are counted too.
                licznik += 1
                ' With receipts off, an entry needs a non-blank NIP or a non-empty PESEL.
                ' Appending "" turns Nothing into "", and PESEL is not trimmed here.
                If Importuj_Paragony Or (Not Importuj_Paragony And ((rejestr_vat.NIP & "").Trim <> "" Or (rejestr_vat.PESEL & "") <> "")) Then
                    ' In demo mode the loop ends at the first qualifying entry whose counter
                    ' exceeds 2, before it is processed. With licznik starting at 0, at most the
                    ' first two entries are written.
                    If _Czy_Wersja_Demo And licznik > 2 Then
                        licznik = 0
                        Exit For
                    End If

                    Try

                        Form1.TSL_Status.TextAlign = ContentAlignment.MiddleLeft
                        Form1.TSL_Status.Font = New Font(Form1.TSL_Status.Font.SystemFontName, 8, FontStyle.Regular)
                        Form_Status_Dodaj_Opis("(" & licznik & " z " & liczba & " ) Generuję zapisy VAT dla kontrahenta: " & rejestr_vat.PODMIOT & IIf((rejestr_vat.PESEL & "").Trim <> "", " (PESEL:" & rejestr_vat.PESEL & ") ", "") & " data: " & rejestr_vat.DATA_WYSTAWIENIA, False, "", False, False)

                        Form1.TSL_Status.Text = "(" & licznik & " z " & liczba & " ) Generuję zapisy VAT dla kontrahenta: " & rejestr_vat.PODMIOT & IIf((rejestr_vat.PESEL & "").Trim <> "", " (PESEL:" & rejestr_vat.PESEL & ") ", "")
                        ' Processes pending window messages so the new status text is painted
                        ' while this long loop runs.
                        My.Application.DoEvents()

                        ' A fresh session is opened for every entry, so the new record, the
                        ' contractor lookup and Save all use that session.
                        JK_OPT_Sesja = JK_OPT_Login.CreateSession()

                        Dim rVAT As CDNRVAT.VAT = JK_OPT_Sesja.CreateObject("CDN.RejestryVat").AddNew

                        Dim Kontrahent As CDNHeal.Kontrahent

                        Try

                            ' NIP lookup is used only when NIP is non-blank and PODMIOT is not the
                            ' literal "000000000000"; otherwise the code in PODMIOT is matched.
                            If (rejestr_vat.NIP & "").Trim <> "" And rejestr_vat.PODMIOT <> "000000000000" Then
                                Kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Nip='" & rejestr_vat.NIP.Replace(" ", "").Replace("-", "").Trim.Replace("'", "''") & "'") '  wg NIP-u
                            Else
                                Kontrahent = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & Replace(rejestr_vat.PODMIOT, "'", "''") & "'") '  wg kodu

                            End If

                        Catch Ex As Exception

                            oo()

                            ' On a failed lookup, a contractor with a single address is assembled
                            ' from the entry's own fields and created; appending "" turns Nothing
                            ' fields into empty strings.
                            Dim K As New _KONTRAHENT
                            K.AKRONIM = rejestr_vat.PODMIOT & ""
                            K.KRAJ_ISO = rejestr_vat.NIP_KRAJ & ""
                            Dim A As New _ADRES

                            A.NIP = rejestr_vat.NIP & ""
                            A.NIP_KRAJ = rejestr_vat.NIP_KRAJ & ""
                            A.NAZWA1 = rejestr_vat.NAZWA1 & ""
                            A.NAZWA2 = rejestr_vat.NAZWA2 & ""
                            A.NAZWA3 = rejestr_vat.NAZWA3 & ""
                            K.FINALNY = rejestr_vat.FINALNY & ""
                            A.PESEL = rejestr_vat.PESEL & ""
                            A.ULICA = rejestr_vat.ULICA & ""
                            A.NR_DOMU = rejestr_vat.NR_DOMU & ""
                            A.NR_LOKALU = rejestr_vat.NR_LOKALU & ""
                            A.KOD_POCZTOWY = rejestr_vat.KOD_POCZTOWY & ""
                            A.MIASTO = rejestr_vat.MIASTO & ""
                            A.KRAJ = rejestr_vat.KRAJ & ""
                            K.DodajAdres(A)
                            Kontrahent = JK_OPT_Dodaj_KNT(K)
                            oo()

                        End Try

                        ' If creating the contractor threw, control is already in the outer Catch,
                        ' so the entry is reported and not saved.
                        rVAT.Podmiot = Kontrahent

                        ' Country prefix and NIP are joined without a separator, e.g. "PL" and
                        ' "1234567890" give "PL1234567890".
                        rVAT.NipE = rejestr_vat.NIP_KRAJ & rejestr_vat.NIP
                        rVAT.Pesel = rejestr_vat.PESEL & ""
                        rVAT.Dokument = rejestr_vat.NUMER 
                        rVAT.JPK_FA = 1


                        ' Typ is 2 for a sale entry and 1 for any other.
                        rVAT.Typ = IIf(rejestr_vat.Czy_Sprzedaz, 2, 1)

                        rVAT.Rejestr = rejestr_vat.REJESTR
                        Form_Status_Dodaj_Opis("#SUstawiono rejestr: " & rVAT.Rejestr, False, "", False, False)

                        ' Both the record date and the operation date come from DATA_SPRZEDAZY,
                        ' formatted as yyyy-MM-dd text.
                        rVAT.DataZap = Format(rejestr_vat.DATA_SPRZEDAZY, "yyyy-MM-dd")
                        rVAT.DataOpe = Format(rejestr_vat.DATA_SPRZEDAZY, "yyyy-MM-dd")

                        ' The issue date is DATA_WYSTAWIENIA for sales and DATA_WPLYWU otherwise.
                        rVAT.DataWys = Format(IIf(rejestr_vat.Czy_Sprzedaz, rejestr_vat.DATA_WYSTAWIENIA, rejestr_vat.DATA_WPLYWU), "yyyy-MM-dd")
                        rVAT.Termin = Format(rejestr_vat.TERMIN, "yyyy-MM-dd")

                        ' A non-blank KOREKTA marks the record as a correction (1) and is also
                        ' stored as the document it corrects.
                        rVAT.Korekta = IIf((rejestr_vat.KOREKTA & "").Trim <> "", 1, 0)
                        rVAT.KorektaDo = rejestr_vat.KOREKTA
                        rVAT.NrKSeF = rejestr_vat.NrKSeF

                        If (rejestr_vat.NrKSeF & "").Trim <> "" Then
                            Try
                                ' Takes 10 characters starting at position 12 of the trimmed KSeF
                                ' number; any error from this assignment is ignored, so the record
                                ' continues without it.
                                rVAT.KSeFDataPrzyjecia = Mid((rejestr_vat.NrKSeF & "").Trim, 12, 10)
                            Catch ex As Exception

                            End Try
                        End If

                        If Not IsNothing(rejestr_vat.Atrybuty_GTU) Then
                            ' Attributes of kind TYP_DOKUMENTU add their wartosc as the JPK code;
                            ' every other attribute adds the name of its kod enum member.
                            For Each atr_gtu As _GTU In rejestr_vat.Atrybuty_GTU
                                If atr_gtu.kod = _GTU.Enum_Kod.TYP_DOKUMENTU Then
                                    rVAT.DodajKodJPKV7Bezwarunkowo(atr_gtu.wartosc)
                                Else
                                    rVAT.DodajKodJPKV7Bezwarunkowo(atr_gtu.kod.ToString)
                                End If
                            Next
                        Else
                            oo()

                        End If

                        ' Both sale branches apply the same rule. The payment form from the file
                        ' is only logged and is replaced by a configured form:
                        ' Forma_Platnosci_Sprzedaz_Przelewowe when TERMIN differs from
                        ' DATA_SPRZEDAZY, and Forma_Platnosci_Ustalona when the two dates match.
                        If rejestr_vat.Czy_Sprzedaz And rejestr_vat.Czy_Sprzedaz_Paragony Then
                            If rejestr_vat.TERMIN <> rejestr_vat.DATA_SPRZEDAZY Then
                                rVAT.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Forma_Platnosci_Sprzedaz_Przelewowe & "'")
                                Form_Status_Dodaj_Opis("#ZForma płatności odczytana z pliku: " & rejestr_vat.FORMA_PLATNOSCI & " podmieniamy na: " & Forma_Platnosci_Sprzedaz_Przelewowe, False, "", False, False)
                            Else
                                rVAT.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Forma_Platnosci_Ustalona & "'")
                                Form_Status_Dodaj_Opis("#ZForma płatności odczytana z pliku: " & rejestr_vat.FORMA_PLATNOSCI & "  forma do podmiany: " & Forma_Platnosci & " podmieniamy na: " & Forma_Platnosci_Ustalona, False, "", False, False)
                            End If

                            ' Each VAT line copies rate, net and VAT amounts, with deduction flag
                            ' 1 and purchase kind 4.
                            For Each pvat As _PozycjaVAT In rejestr_vat.PozycjeVAT
                                Dim Pozycja As CDNRVAT.VATElement = rVAT.Elementy.AddNew
                                Pozycja.Stawka = pvat.STAWKA_VAT
                                Pozycja.Odliczenia = 1
                                Pozycja.RodzajZakupu = 4
                                Pozycja.Netto = pvat.NETTO
                                Pozycja.VAT = pvat.VAT

                            Next
                        ElseIf rejestr_vat.Czy_Sprzedaz And Not rejestr_vat.Czy_Sprzedaz_Paragony Then
                            If rejestr_vat.TERMIN <> rejestr_vat.DATA_SPRZEDAZY Then
                                rVAT.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Forma_Platnosci_Sprzedaz_Przelewowe & "'")
                                Form_Status_Dodaj_Opis("#ZForma płatności odczytana z pliku: " & rejestr_vat.FORMA_PLATNOSCI & " podmieniamy na: " & Forma_Platnosci_Sprzedaz_Przelewowe, False, "", False, False)
                            Else
                                rVAT.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Forma_Platnosci_Ustalona & "'")
                                Form_Status_Dodaj_Opis("#ZForma płatności odczytana z pliku: " & rejestr_vat.FORMA_PLATNOSCI & "  forma do podmiany: " & Forma_Platnosci & " podmieniamy na: " & Forma_Platnosci_Ustalona, False, "", False, False)
                            End If

                            For Each pvat As _PozycjaVAT In rejestr_vat.PozycjeVAT
                                Dim Pozycja As CDNRVAT.VATElement = rVAT.Elementy.AddNew
                                Pozycja.Stawka = pvat.STAWKA_VAT
                                Pozycja.Odliczenia = 1
                                Pozycja.RodzajZakupu = 4
                                Pozycja.Netto = pvat.NETTO
                                Pozycja.VAT = pvat.VAT

                            Next

                        Else
                            ' Non-sale entries keep the payment form named in the file, looked up
                            ' by name with quotes doubled.
                            rVAT.FormaPlatnosci = JK_OPT_Sesja.CreateObject("CDN.FormyPlatnosci").Item("FPl_Nazwa='" & Replace(rejestr_vat.FORMA_PLATNOSCI, "'", "''") & "'")
                            Dim czy_wstawiona_pozycja As Boolean = False
                            For Each pvat As _PozycjaVAT In rejestr_vat.PozycjeVAT
                                ' A line flagged "T" (trimmed, any case) switches the whole record
                                ' to Rodzaj 5 and is added with rate 0, no deduction and zero VAT,
                                ' keeping its net amount; other lines are copied as in the sale
                                ' branches.
                                If (pvat.CZY_VAT_ODWROCONY & "").Trim.ToUpper = "T" Then
                                    czy_wstawiona_pozycja = True
                                    rVAT.Rodzaj = 5
                                    Dim Pozycja As CDNRVAT.VATElement = rVAT.Elementy.AddNew
                                    Pozycja.Stawka = 0
                                    Pozycja.Odliczenia = 0
                                    Pozycja.RodzajZakupu = 4
                                    Pozycja.Netto = pvat.NETTO
                                    Pozycja.VAT = 0


                                Else
                                    Dim Pozycja As CDNRVAT.VATElement = rVAT.Elementy.AddNew
                                    Pozycja.Stawka = pvat.STAWKA_VAT
                                    Pozycja.Odliczenia = 1
                                    Pozycja.RodzajZakupu = 4
                                    Pozycja.Netto = pvat.NETTO
                                    Pozycja.VAT = pvat.VAT


                                End If


                            Next

                        End If


                        Dim duplikat As String

                        ' An empty result means no conflicting record. Only then is the session
                        ' saved; otherwise the conflicting documents are logged and nothing is
                        ' saved for this entry.
                        duplikat = rVAT.SprawdzDuplikatVATEx(0)

                        If duplikat = "" Then
                            JK_OPT_Sesja.Save()

                        Else
                            Form_Status_Dodaj_Opis("#CBłąd generowania zapisu VAT! - duplikacja z dokumentem(ami): " & duplikat, False, "", False, False)

                        End If

                    Catch ex As Exception

                        ' Any error while building or saving the entry is logged, with the inner
                        ' exception's message when one exists, and the loop moves on to the next
                        ' entry.
                        If Not IsNothing(ex.InnerException) Then
                            Form_Status_Dodaj_Opis("#CBłąd generowania zapisu VAT! " & vbCrLf & ex.Message & vbCrLf & ex.InnerException.Message, False, "", False, False)

                        Else
                            Form_Status_Dodaj_Opis("#CBłąd generowania zapisu VAT! " & vbCrLf & ex.Message, False, "", False, False)

                        End If
                    End Try
                Else
                    ' Entries that fail the NIP/PESEL filter are logged as skipped receipts.
                    Form_Status_Dodaj_Opis("#S" & "(" & licznik & " z " & liczba & " ) pomijam paragon: " & rejestr_vat.NUMER, False, "", False, False)
                    Form1.TSL_Status.Text = "(" & licznik & " z " & liczba & " ) pomijam paragon: " & rejestr_vat.NUMER

                End If

                ' Integer and floating division agree only for multiples of 10, so memory
                ' reduction runs on every tenth count: 20\10 = 2 equals 20/10 = 2.0, while 25\10 =
                ' 2 differs from 25/10 = 2.5.
                If licznik \ 10 = licznik / 10 Then
                    JK_Reduktor_Pamieci.JK_Redukuj_Pamiec()
                End If


            Next
            ' The demo note is written whenever demo mode is on, whether or not the limit was
            ' reached.
            If _Czy_Wersja_Demo Then
                Form_Status_Dodaj_Opis("#CWersja DEMO przenosi max 10 dokumentów.", False, "", False, False)
            End If

            My.Application.DoEvents()

        End If

        ' The status label is shown and cleared even when there were no entries to process.
        Form1.TSL_Status.Visible = True
        Form1.TSL_Status.Text = ""

    End Sub

End Module
