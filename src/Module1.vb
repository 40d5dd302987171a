' Defines value-type models and module-wide instances for a _Dokument with its _Pozycja list, VAT
' register entries (_RejestrVAT) with their _PozycjaVAT, _GTU and _PlatnoscVAT lists, and a
' contractor set (_Kontrahenci) with _ADRES lists. Every collection inside these structures starts
' as Nothing and is created by the first add or lookup method that touches it, so code that reads
' a field directly must allow for Nothing. Register entries and contractors are stored in a list
' and also indexed in string-keyed dictionaries whose keys are built at add time. Because all of
' these are structures, a method changes state only when it is called on the stored variable
' itself, such as the module fields, and not on a copy.
Imports JK_Bibliotekax_4

Public Module Module1

    Private czy_blad As Boolean = False

    Public Structure _Dokument
        Dim Naglowek As _Naglowek
        Dim Pozycje As List(Of _Pozycja)
        Public Sub DodajPozycje(Pozycja As _Pozycja)
            ' The list is created lazily, so a freshly declared _Dokument has Pozycje = Nothing
            ' until the first call.
            If IsNothing(Pozycje) Then Pozycje = New List(Of _Pozycja)
            Pozycje.Add(Pozycja)
        End Sub
    End Structure
    Public Structure _Naglowek
        Dim KntID As Integer
        Dim Nip As String
        Dim Akronim As String
        Dim Nazwa As String
        Dim Adres As String
        Dim KodPocztowy As String
        Dim Miasto As String
        Dim DataSprzedazy As Date
        Dim DataWystawienia As Date
        Dim Termin As Date
        Dim NumerObcy As String
        Dim Waluta As String
        Dim FormaPlat As String
    End Structure
    Public Structure _Pozycja
        Dim KodTowaru As String
        Dim Nazwa As String
        Dim Ilosc As Double
        Dim Cena As Double
        Dim StawkaVAT As Double
        Dim Opis As String
        Dim EAN As String
    End Structure

    ''' <summary>
    ''' New on a structure only yields default values, so every inner list and dictionary stays
    ''' Nothing until a Dodaj method runs on these fields; calling methods on a local copy would
    ''' leave these module fields unchanged.
    ''' </summary>
    Public JK_Dokument As New _Dokument
    Public JK_Kontrahenci As New _Kontrahenci
    Public JK_Rejestry As New _RejestryVAT

    Public Structure _RejestryVAT
        Dim RejestryVAT As List(Of _RejestrVAT)
        ''' <summary>
        ''' Keys are NUMER, REJESTR and SumaNettoSYS, joined with "_", and the sum is formatted as
        ''' "000000000.0000". For example, NUMER "A1", REJESTR "R" and sum 1234.5 give
        ''' "A1_R_000001234.5000", with the decimal separator taken from the current culture.
        ''' </summary>
        Dim RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS As Dictionary(Of String, _RejestrVAT)
        Public Sub DodajRejestrVAT_BezDuplikatow_TRANSAKCJA_REJESTR_SumaNettoSYS(RejestrVAT As _RejestrVAT)
            Try
                ' The list and the index are always created together, so the index exists whenever
                ' the list does.
                If IsNothing(Me.RejestryVAT) Then
                    Me.RejestryVAT = New List(Of _RejestrVAT)
                    Me.RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS = New Dictionary(Of String, _RejestrVAT)
                End If
                ' Adds only when no entry with the same number, register and SumaNettoSYS is
                ' present; the same number with a different net sum counts as a separate entry.
                ' SumaNettoSYS must already be set by the caller, because it is read only here and
                ' a later change does not update the key.
                If Not Me.RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS.ContainsKey(RejestrVAT.NUMER & "_" & RejestrVAT.REJESTR & "_" & Format(RejestrVAT.SumaNettoSYS, "000000000.0000")) Then
                    Me.RejestryVAT.Add(RejestrVAT)
                    Me.RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS.Add(RejestrVAT.NUMER & "_" & RejestrVAT.REJESTR & "_" & Format(RejestrVAT.SumaNettoSYS, "000000000.0000"), RejestrVAT)
                End If
            Catch ex As Exception
                ' Any exception, including a blank key part that is Nothing, is routed to
                ' Module_JK_Funkcje.oo and the entry is not added.
                Call Module_JK_Funkcje.oo()
            End Try
        End Sub
        Public Sub DodajRejestrVAT(RejestrVAT As _RejestrVAT)
            Try
                If IsNothing(Me.RejestryVAT) Then
                    Me.RejestryVAT = New List(Of _RejestrVAT)
                    Me.RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS = New Dictionary(Of String, _RejestrVAT)
                End If
                ' There is no key check here. On a repeated key, the list already holds the new
                ' entry when Dictionary.Add throws into the catch, so the list grows while the
                ' index keeps the first entry.
                Me.RejestryVAT.Add(RejestrVAT)
                Me.RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS.Add(RejestrVAT.NUMER & "_" & RejestrVAT.REJESTR & "_" & Format(RejestrVAT.SumaNettoSYS, "000000000.0000"), RejestrVAT)
            Catch ex As Exception
                Call Module_JK_Funkcje.oo()
            End Try
        End Sub
    End Structure
    Public Structure _RejestrVAT
        Dim NrKSeF As String
        Dim Czy_Sprzedaz As Boolean
        Dim Czy_Sprzedaz_Paragony As Boolean
        Dim ID_ZRODLA As String
        Dim MODUL As String
        Dim TYP As String
        Dim REJESTR As String
        Dim DATA_WYSTAWIENIA As Date
        Dim DATA_SPRZEDAZY As Date
        Dim DATA_WPLYWU As Date
        Dim TERMIN As Date
        Dim NUMER As String
        Dim KOREKTA As String
        Dim KOREKTA_NUMER As String
        Dim METODA_KASOWA As String
        Dim FISKALNA As String
        Dim DETALICZNA As String
        Dim WEWNETRZNA As String
        Dim EKSPORT As String
        Dim FINALNY As String
        Dim PODATNIK_CZYNNY As String
        Dim IDENTYFIKATOR_KSIEGOWY As String

        Dim TYP_PODMIOTU As String
        Dim PODMIOT As String
        Dim PODMIOT_ID As String
        Dim PODMIOT_NIP As String

        Dim NAZWA1 As String
        Dim NAZWA2 As String
        Dim NAZWA3 As String
        Dim NIP_KRAJ As String
        Dim NIP As String
        Dim KRAJ As String
        Dim WOJEWODZTWO As String
        Dim POWIAT As String
        Dim GMINA As String
        Dim ULICA As String
        Dim NR_DOMU As String
        Dim NR_LOKALU As String
        Dim MIASTO As String
        Dim KOD_POCZTOWY As String
        Dim POCZTA As String
        Dim DODATKOWE As String

        Dim TYP_PLATNIKA As String
        Dim PLATNIK As String
        Dim PLATNIK_ID As String
        Dim PLATNIK_NIP As String

        Dim PESEL As String
        Dim ROLNIK As String
        Dim KATEGORIA As String
        Dim KATEGORIA_ID As String
        Dim OPIS As String

        Dim WALUTA As String

        Dim FORMA_PLATNOSCI As String
        Dim FORMA_PLATNOSCI_ID As String

        Dim DEKLARACJA_VAT7 As String
        Dim DEKLARACJA_VATUE As String
        Dim DEKLARACJA_VAT27 As String

        Dim KURS_WALUTY As String
        Dim NOTOWANIE_WALUTY_ILE As String
        Dim NOTOWANIE_WALUTY_ZA_ILE As String
        Dim DATA_KURSU As String
        Dim KURS_DO_KSIEGOWANIA As String

        Dim KURS_WALUTY_2 As String
        Dim NOTOWANIE_WALUTY_ILE_2 As String
        Dim NOTOWANIE_WALUTY_ZA_ILE_2 As String
        Dim DATA_KURSU_2 As String

        Dim PLATNOSC_VAT_W_PLN As String

        Dim AKCYZA_NA_WEGIEL As String

        Dim PozycjeVAT As List(Of _PozycjaVAT)
        Dim Atrybuty_GTU As List(Of _GTU)
        Dim PlatnosciVAT As List(Of _PlatnoscVAT)
        ''' <summary>
        ''' Declared without a type, so this field is Object.
        ''' </summary>
        Dim ATRYBUTY
        Dim SumaNettoSYS As Double
        Dim SumaVATSYS As Double

        ''' <summary>
        ''' Running totals taken from NETTO and VAT as lines are added through DodajPozycjeVAT; they
        ''' are separate from the _SYS sums, which are computed on demand.
        ''' </summary>
        Dim SumaNetto_Poz As Double
        Dim SumaVAT_Poz As Double
        Public Sub Dodaj_Atrybuty_GTU(Kod_GTU As String, Optional Wartosc_GTU As String = "")
            ' A blank value or "0" adds nothing, so calling with only a code never adds an
            ' attribute. A Nothing value throws at Trim, because this method has no Try.
            If Not Wartosc_GTU.Trim = "" And Not Wartosc_GTU.Trim = "0" Then
                If IsNothing(Me.Atrybuty_GTU) Then Me.Atrybuty_GTU = New List(Of _GTU)
                Dim GTU As New _GTU

                GTU.kod = _GTU.Enum_Kod._Empty
                ' The match is case-insensitive, so "gtu_01" becomes GTU_01, and an unknown code
                ' is skipped. The list may already have been created, so Atrybuty_GTU can be an
                ' empty list rather than Nothing.
                If [Enum].TryParse(Kod_GTU, True, GTU.kod) Then
                    GTU.wartosc = Wartosc_GTU & ""

                    Me.Atrybuty_GTU.Add(GTU)
                End If
            End If

        End Sub
        Public Sub DodajPozycjeVAT(PozycjaVAT As _PozycjaVAT)
            If IsNothing(Me.PozycjeVAT) Then Me.PozycjeVAT = New List(Of _PozycjaVAT)
            Me.PozycjeVAT.Add(PozycjaVAT)

            ' Totals grow only through this method; lines added straight to PozycjeVAT are not
            ' counted. For example, lines with NETTO 100 and 50 leave SumaNetto_Poz at 150.
            Me.SumaNetto_Poz += PozycjaVAT.NETTO
            Me.SumaVAT_Poz += PozycjaVAT.VAT

        End Sub
        Public Sub DodajPlatnosciVAT(PlatnoscVAT As _PlatnoscVAT)
            If IsNothing(Me.PlatnosciVAT) Then Me.PlatnosciVAT = New List(Of _PlatnoscVAT)
            Me.PlatnosciVAT.Add(PlatnoscVAT)

        End Sub
        ''' <summary>
        ''' Without a declared return type this returns Object: a Double sum of NETTO_SYS over all
        ''' lines, Integer 0 when there are no lines, or Nothing when an exception reaches the
        ''' catch.
        ''' </summary>
        Function OddajSumeNetto_SYS()
            Dim Suma As Double
            Try
                If Not IsNothing(Me.PozycjeVAT) Then
                    Suma = 0.0
                    For Each e In Me.PozycjeVAT
                        Suma += e.NETTO_SYS
                    Next
                    Return Suma
                Else
                    Return 0
                End If
            Catch ex As Exception
                Call Module_JK_Funkcje.oo()
            End Try
        End Function
        ''' <summary>
        ''' Same result rules as OddajSumeNetto_SYS, summed over VAT_SYS.
        ''' </summary>
        Function OddajSumeVAT_SYS()
            Dim Suma As Double
            Try
                If Not IsNothing(Me.PozycjeVAT) Then
                    Suma = 0.0
                    For Each e In Me.PozycjeVAT
                        Suma += e.VAT_SYS
                    Next
                    Return Suma
                Else
                    Return 0
                End If
            Catch ex As Exception
                Call Module_JK_Funkcje.oo()
            End Try
        End Function
    End Structure

    ''' <summary>
    ''' NETTO/VAT feed the running totals on the register entry, NETTO_SYS/VAT_SYS are what the
    ''' OddajSume functions add up, and the SYS2 pair is read by nothing in this module.
    ''' </summary>
    Public Structure _PozycjaVAT
        Dim KATEGORIA_POS As String
        Dim KATEGORIA_ID_POS As String
        Dim STAWKA_VAT As Double
        Dim STATUS_VAT As String

        Dim NETTO As Double
        Dim VAT As Double

        Dim NETTO_SYS As Double
        Dim VAT_SYS As Double

        Dim NETTO_SYS2 As Double
        Dim VAT_SYS2 As Double

        Dim RODZAJ_SPRZEDAZY As String
        Dim UWZ_W_PROPORCJI As String

        Dim CZY_VAT_ODWROCONY As String

    End Structure
    Public Structure _GTU
        ''' <summary>
        ''' Set only through Enum.TryParse in Dodaj_Atrybuty_GTU; _Empty is the value it starts from
        ''' before parsing.
        ''' </summary>
        Dim kod As Enum_Kod
        Dim wartosc As String
        Public Enum Enum_Kod
            _Empty
            TYP_DOKUMENTU
            GTU_01
            GTU_02
            GTU_03
            GTU_04
            GTU_05
            GTU_06
            GTU_07
            GTU_08
            GTU_09
            GTU_10
            GTU_11
            GTU_12
            GTU_13
            SW
            EE
            TP
            TT_WNT
            TT_D
            MR_T
            MR_UZ
            I_42
            I_63
            B_SPV
            B_SPV_DOSTAWA
            B_MPV_PROWIZJA
            MPP
        End Enum
    End Structure

    ''' <summary>
    ''' One payment row appended through DodajPlatnosciVAT; unlike the string quote fields on
    ''' _RejestrVAT, the quote fields here are Double.
    ''' </summary>
    Public Structure _PlatnoscVAT
        Dim ID_ZRODLA_PLAT As String
        Dim TERMIN_PLAT As Date
        Dim FORMA_PLATNOSCI_PLAT As String
        Dim FORMA_PLATNOSCI_ID_PLAT As String
        Dim KWOTA_PLAT As Double
        Dim WALUTA_PLAT As String
        Dim KURS_WALUTY_PLAT As String
        Dim NOTOWANIE_WALUTY_ILE_PLAT As Double
        Dim NOTOWANIE_WALUTY_ZA_ILE_PLAT As Double
        Dim KWOTA_PLN_PLAT As Double
        Dim KIERUNEK As String
        Dim PODLEGA_ROZLICZENIU As String
        Dim KONTO As String
        Dim NIE_NALICZAJ_ODSETEK As String
        Dim PRZELEW_SEPA As String
        Dim DATA_KURSU_PLAT As Date
        Dim WALUTA_DOK As String


        Dim PLATNOSC_TYP_PODMIOTU As String
        Dim PLATNOSC_PODMIOT As String
        Dim PLATNOSC_PODMIOT_ID As String
        Dim PLATNOSC_PODMIOT_NIP As String

        Dim PLAT_KATEGORIA As String
        Dim PLAT_KATEGORIA_ID As String

        Dim PLAT_ELIXIR_O1 As String
        Dim PLAT_ELIXIR_O2 As String
        Dim PLAT_ELIXIR_O3 As String
        Dim PLAT_ELIXIR_O4 As String

    End Structure


    Public Structure _Kontrahenci
        Dim Kontrahenci As List(Of _KONTRAHENT)
        Dim Kontrahenci_Index_NIP As Dictionary(Of String, _KONTRAHENT)
        Dim Kontrahenci_Index_Akronim As Dictionary(Of String, _KONTRAHENT)
        Public Sub DodajKontrahenta(Kontrahent As _KONTRAHENT)
            ' All three collections are created together on first use, keeping the two indexes
            ' available whenever the list exists.
            If IsNothing(Me.Kontrahenci) Then
                Me.Kontrahenci = New List(Of _KONTRAHENT)
                Me.Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                Me.Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)
            End If
            Me.Kontrahenci.Add(Kontrahent)
            ' Indexes by the NIP of the first address only, so ADRESY must hold at least one entry
            ' or this throws; no Try is present, so that and a duplicate NIP or akronim propagate
            ' to the caller after the list has already taken the contractor. The blank test trims,
            ' but the key is stored untrimmed.
            If (Kontrahent.ADRESY(0).NIP & "").Trim <> "" Then Me.Kontrahenci_Index_NIP.Add(Kontrahent.ADRESY(0).NIP & "", Kontrahent)
            If (Kontrahent.AKRONIM & "").Trim <> "" Then Me.Kontrahenci_Index_Akronim.Add(Kontrahent.AKRONIM & "", Kontrahent)
        End Sub
        Public Sub DodajKontrahentaJakGoNieMa(Kontrahent As _KONTRAHENT, Nip As String, Akronim As String)
            Try
                If IsNothing(Me.Kontrahenci) Then
                    Me.Kontrahenci = New List(Of _KONTRAHENT)
                    Me.Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                    Me.Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)
                End If
                ' The contractor is appended to the list on every call; only the index entries are
                ' skipped when the key already exists, so lookups keep returning the first
                ' contractor registered under that NIP or akronim.
                Me.Kontrahenci.Add(Kontrahent)
                ' Nip and Akronim come from the caller and are not read from the contractor, so
                ' the index can use keys that differ from its own fields. A Nothing argument
                ' throws at Trim and goes to the catch, after the list has already been extended.
                If Nip.Trim <> "" Then
                    If Not Me.Kontrahenci_Index_NIP.ContainsKey(Nip) Then
                        Me.Kontrahenci_Index_NIP.Add(Nip, Kontrahent)
                    End If
                End If
                If Akronim.Trim <> "" Then
                    If Not Me.Kontrahenci_Index_Akronim.ContainsKey(Akronim) Then
                        Me.Kontrahenci_Index_Akronim.Add(Akronim, Kontrahent)
                    End If
                End If
            Catch ex As Exception
                Call Module_JK_Funkcje.oo()
            End Try
        End Sub
        Public Function OddajKontrahenta_AKRONIM(Akronim As String) As _KONTRAHENT
            Try

                Dim Kontrahent As New _KONTRAHENT
                ' A blank akronim skips the lookup and returns the default _KONTRAHENT, whose
                ' fields are all Nothing.
                If Akronim.Trim <> "" Then
                    If IsNothing(Me.Kontrahenci) Then
                        Me.Kontrahenci = New List(Of _KONTRAHENT)
                        Me.Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                        Me.Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)
                    End If

                    ' Matching is exact and case-sensitive on the stored key; on a miss
                    ' TryGetValue overwrites Kontrahent with the default structure, so the caller
                    ' receives an empty contractor and no exception.
                    Me.Kontrahenci_Index_Akronim.TryGetValue(Akronim, Kontrahent)

                End If
                Return Kontrahent
            Catch ex As Exception
                Call Module_JK_Funkcje.oo()
            End Try
        End Function
        Public Function OddajKontrahenta_NIP(NIP As String) As _KONTRAHENT
            Try

                Dim Kontrahent As New _KONTRAHENT
                ' Same rules as the akronim lookup: a blank NIP or a miss returns the default
                ' _KONTRAHENT, and the lookup also creates the collections when they are missing.
                If NIP.Trim <> "" Then
                    If IsNothing(Me.Kontrahenci) Then
                        Me.Kontrahenci = New List(Of _KONTRAHENT)
                        Me.Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                        Me.Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)
                    End If

                    Me.Kontrahenci_Index_NIP.TryGetValue(NIP, Kontrahent)

                End If
                Return Kontrahent
            Catch ex As Exception
                Call Module_JK_Funkcje.oo()
            End Try
        End Function
    End Structure

    Public Structure _KONTRAHENT
        Dim AKRONIM As String
        Dim EKSPORT As String
        Dim FINALNY As String
        Dim PLATNIK_VAT As String
        Dim FORMA_PLATNOSCI As String
        Dim KRAJ_ISO As String

        Dim ADRESY As List(Of _ADRES)
        Dim ALGORYTM As String
        Public Sub DodajAdres(Adres As _ADRES)
            ' Address order matters, because the first address added is the one DodajKontrahenta
            ' indexes by NIP.
            If IsNothing(Me.ADRESY) Then Me.ADRESY = New List(Of _ADRES)
            Me.ADRESY.Add(Adres)
        End Sub
    End Structure

    Public Structure _ADRES
        Dim STATUS As String ' "OBECNY", "BYLY"
        Dim NAZWA1 As String
        Dim NAZWA2 As String
        Dim NAZWA3 As String
        Dim KRAJ As String
        Dim WOJEWODZTWO As String
        Dim ULICA As String
        Dim NR_DOMU As String
        Dim NR_LOKALU As String
        Dim MIASTO As String
        Dim KOD_POCZTOWY As String
        Dim NIP_KRAJ As String
        Dim NIP As String
        Dim REGON As String
        Dim PESEL As String
        Dim TELEFON1 As String
        Dim TELEFON2 As String
        Dim DODATKOWE As String
    End Structure

    ''' <summary>
    ''' Module-level and True unless changed, so its value is shared by every caller for the whole
    ''' run.
    ''' </summary>
    Public _Szukaj_Najpierw_NIP As Boolean = True

    ''' <summary>
    ''' Module-level strings that start empty and are shared across the program; nothing in this
    ''' module assigns them.
    ''' </summary>
    Public Forma_Platnosci As String = ""
    Public Forma_Platnosci_Ustalona As String = ""

    Public Forma_Platnosci_Sprzedaz_Przelewowe As String = ""

End Module
