Imports JK_Bibliotekax_4.Module_JK_Funkcje

Partial Public Module Module1

    ''' <summary>
    ''' The list and the index hold separate copies of each structure. Value fields such as the sums
    ''' differ per copy, while lists like PozycjeVAT are shared.
    ''' </summary>
    Public Structure _RejestryVAT
        Public RejestryVAT As List(Of _RejestrVAT)
        Public RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS As Dictionary(Of String, _RejestrVAT)

        ''' <summary>
        ''' The key is NUMER_REJESTR_SumaNettoSYS. An entry whose key already exists is dropped
        ''' silently and the first one stays. SumaNettoSYS must be set before the call, since it is
        ''' not computed from the positions here.
        ''' </summary>
        Public Sub DodajRejestrVAT_BezDuplikatow_TRANSAKCJA_REJESTR_SumaNettoSYS(ByVal RejestrVAT As _RejestrVAT)
            Try
                If IsNothing(RejestryVAT) Then
                    RejestryVAT = New List(Of _RejestrVAT)
                    RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS = New Dictionary(Of String, _RejestrVAT)
                End If


                ' NUMER "FV/1", REJESTR "S" and SumaNettoSYS 1234.5 give "FV/1_S_000001234.5000",
                ' with the decimal separator taken from the current culture. Sums that agree to
                ' four decimals produce the same key.
                If Not RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS.ContainsKey(RejestrVAT.NUMER & "_" & RejestrVAT.REJESTR & "_" & Format(RejestrVAT.SumaNettoSYS, "000000000.0000")) Then
                    RejestryVAT.Add(RejestrVAT)
                    RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS.Add(RejestrVAT.NUMER & "_" & RejestrVAT.REJESTR & "_" & Format(RejestrVAT.SumaNettoSYS, "000000000.0000"), RejestrVAT)
                End If
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try
        End Sub
        ''' <summary>
        ''' Appends without checking. A key already in the index makes Add throw into the Catch
        ''' after the list has grown, so the list and the index then differ.
        ''' </summary>
        Public Sub DodajRejestrVAT(ByVal RejestrVAT As _RejestrVAT)
            Try
                If IsNothing(RejestryVAT) Then
                    RejestryVAT = New List(Of _RejestrVAT)
                    RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS = New Dictionary(Of String, _RejestrVAT)
                End If

                RejestryVAT.Add(RejestrVAT)
                RejestryVAT_Index__NUMER_REJESTR_SumaNettoSYS.Add(RejestrVAT.NUMER & "_" & RejestrVAT.REJESTR & "_" & Format(RejestrVAT.SumaNettoSYS, "000000000.0000"), RejestrVAT)
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try
        End Sub

    End Structure


    ''' <summary>
    ''' SumaNettoSYS and SumaVATSYS are plain fields set by the caller. SumaNetto_Poz and
    ''' SumaVAT_Poz are kept only by DodajPozycjeVAT.
    ''' </summary>
    Public Structure _RejestrVAT
        Public NrKSeF As String
        Dim Czy_Sprzedaz As Boolean
        Dim Czy_Sprzedaz_Paragony As Boolean

        Public ID_ZRODLA As String
        Public MODUL As String
        Public TYP As String
        Public REJESTR As String
        Public DATA_WYSTAWIENIA As DateTime
        Public DATA_SPRZEDAZY As DateTime
        Public DATA_WPLYWU As DateTime
        Public TERMIN As DateTime

        Public NUMER As String
        Public KOREKTA As String
        Public KOREKTA_NUMER As String
        Public METODA_KASOWA As String
        Public FISKALNA As String
        Public DETALICZNA As String
        Public WEWNETRZNA As String
        Public EKSPORT As String
        Public FINALNY As String
        Public PODATNIK_CZYNNY As String
        Public IDENTYFIKATOR_KSIEGOWY As String

        Public TYP_PODMIOTU As String
        Public PODMIOT As String
        Public PODMIOT_ID As String
        Public PODMIOT_NIP As String
        Public NAZWA1 As String
        Public NAZWA2 As String
        Public NAZWA3 As String
        Public NIP_KRAJ As String
        Public NIP As String
        Public KRAJ As String
        Public WOJEWODZTWO As String
        Public POWIAT As String
        Public GMINA As String
        Public ULICA As String
        Public NR_DOMU As String
        Public NR_LOKALU As String
        Public MIASTO As String
        Public KOD_POCZTOWY As String
        Public POCZTA As String
        Public DODATKOWE As String

        Public TYP_PLATNIKA As String
        Public PLATNIK As String
        Public PLATNIK_ID As String
        Public PLATNIK_NIP As String
        Public PESEL As String
        Public ROLNIK As String

        Public KATEGORIA As String
        Public KATEGORIA_ID As String

        Public OPIS As String

        Public WALUTA As String
        Public FORMA_PLATNOSCI As String
        Public FORMA_PLATNOSCI_ID As String

        Public DEKLARACJA_VAT7 As String
        Public DEKLARACJA_VATUE As String
        Public DEKLARACJA_VAT27 As String

        Public KURS_WALUTY As String
        Public NOTOWANIE_WALUTY_ILE As String
        Public NOTOWANIE_WALUTY_ZA_ILE As String
        Public DATA_KURSU As String
        Public KURS_DO_KSIEGOWANIA As String

        Public KURS_WALUTY_2 As String
        Public NOTOWANIE_WALUTY_ILE_2 As String
        Public NOTOWANIE_WALUTY_ZA_ILE_2 As String
        Public DATA_KURSU_2 As String

        Public PLATNOSC_VAT_W_PLN As String
        Public AKCYZA_NA_WEGIEL As String

        Public PozycjeVAT As List(Of _PozycjaVAT)
        Public Atrybuty_GTU As List(Of _GTU)
        Public PlatnosciVAT As List(Of _PlatnoscVAT)
        Public ATRYBUTY As Object


        Public SumaNettoSYS As Double
        Public SumaVATSYS As Double

        Public SumaNetto_Poz As Double
        Public SumaVAT_Poz As Double

        ''' <summary>
        ''' Skips values that are blank or "0". Wartosc_GTU must not be Nothing, because Trim would
        ''' throw and there is no Catch here. Codes are not checked for duplicates.
        ''' </summary>
        Public Sub Dodaj_Atrybuty_GTU(Kod_GTU As String, Optional Wartosc_GTU As String = "")
            ' nie dodaj GTU z pusta wartoscia
            If Wartosc_GTU.Trim = "" Or Wartosc_GTU.Trim = "0" Then Exit Sub


            If IsNothing(Atrybuty_GTU) Then Atrybuty_GTU = New List(Of _GTU)
            Dim Nowy_GTU As New _GTU
            Dim tmp_bool As Boolean
            ' Nothing sets kod to _Empty, the zero value.
            Nowy_GTU.kod = Nothing
            ' Names match case-insensitively, and unknown codes are skipped silently. Numeric text
            ' also parses, so "2" gives GTU_01.
            tmp_bool = [Enum].TryParse(Kod_GTU, True, Nowy_GTU.kod)
            If tmp_bool = True Then
                Nowy_GTU.wartosc = Wartosc_GTU & ""
                Atrybuty_GTU.Add(Nowy_GTU)
            End If
        End Sub
        ''' <summary>
        ''' The running totals use NETTO and VAT. Positions added straight to PozycjeVAT are not
        ''' counted.
        ''' </summary>
        Public Sub DodajPozycjeVAT(ByVal PozycjaVAT As _PozycjaVAT)
            If IsNothing(PozycjeVAT) Then PozycjeVAT = New List(Of _PozycjaVAT)
            PozycjeVAT.Add(PozycjaVAT)
            SumaNetto_Poz += PozycjaVAT.NETTO
            SumaVAT_Poz += PozycjaVAT.VAT

        End Sub
        Public Sub DodajPlatnosciVAT(ByVal PlatnoscVAT As _PlatnoscVAT)
            If IsNothing(PlatnosciVAT) Then PlatnosciVAT = New List(Of _PlatnoscVAT)
            PlatnosciVAT.Add(PlatnoscVAT)
        End Sub

        ''' <summary>
        ''' Returns Object: a Double sum of NETTO_SYS, Integer 0 when there are no positions, or
        ''' Nothing if an exception reaches the Catch. It does not update SumaNettoSYS.
        ''' </summary>
        Public Function OddajSumeNetto_SYS()
            Try
                If Not IsNothing(PozycjeVAT) Then
                    Dim Suma_SYS As Double = 0
                    Dim Poz As _PozycjaVAT
                    For Each Poz In PozycjeVAT
                        Suma_SYS += Poz.NETTO_SYS
                    Next
                    Return Suma_SYS
                Else
                    Return 0
                End If
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try
        End Function
        ''' <summary>
        ''' Same as OddajSumeNetto_SYS, summing VAT_SYS.
        ''' </summary>
        Public Function OddajSumeVAT_SYS()
            Try
                If Not IsNothing(PozycjeVAT) Then
                    Dim Suma_SYS As Double = 0
                    Dim Poz As _PozycjaVAT
                    For Each Poz In PozycjeVAT
                        Suma_SYS += Poz.VAT_SYS
                    Next
                    Return Suma_SYS
                Else
                    Return 0
                End If
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try
        End Function

    End Structure

    Public Structure _PozycjaVAT
        Public KATEGORIA_POS As String
        Public KATEGORIA_ID_POS As String
        Public STAWKA_VAT As Double
        Public STATUS_VAT As String
        Public NETTO As Double
        Public VAT As Double
        Public NETTO_SYS As Double
        Public VAT_SYS As Double
        Public NETTO_SYS2 As Double
        Public VAT_SYS2 As Double
        Public RODZAJ_SPRZEDAZY As String
        Public UWZ_W_PROPORCJI As String
        Public CZY_VAT_ODWROCONY As String
    End Structure

    Public Structure _PlatnoscVAT
        Public ID_ZRODLA_PLAT As String
        Public TERMIN_PLAT As Date
        Public FORMA_PLATNOSCI_PLAT As String
        Public FORMA_PLATNOSCI_ID_PLAT As String
        Public KWOTA_PLAT As Double

        Public WALUTA_PLAT As String
        Public KURS_WALUTY_PLAT As String
        Public NOTOWANIE_WALUTY_ILE_PLAT As Double
        Public NOTOWANIE_WALUTY_ZA_ILE_PLAT As Double
        Public KWOTA_PLN_PLAT As Double

        Public KIERUNEK As String
        Public PODLEGA_ROZLICZENIU As String
        Public KONTO As String
        Public NIE_NALICZAJ_ODSETEK As String
        Public PRZELEW_SEPA As String

        Public DATA_KURSU_PLAT As Date
        Public WALUTA_DOK As String


        Public PLATNOSC_TYP_PODMIOTU As String
        Public PLATNOSC_PODMIOT As String
        Public PLATNOSC_PODMIOT_ID As String
        Public PLATNOSC_PODMIOT_NIP As String
        Public PLAT_KATEGORIA As String
        Public PLAT_KATEGORIA_ID As String

        Public PLAT_ELIXIR_O1 As String
        Public PLAT_ELIXIR_O2 As String
        Public PLAT_ELIXIR_O3 As String
        Public PLAT_ELIXIR_O4 As String

    End Structure

    Public Structure _GTU

        Public kod As Enum_Kod
        Public wartosc As String

        ''' <summary>
        ''' _Empty is 0 and is the default of a new _GTU. The order fixes the numeric values, so
        ''' inserting a member shifts every later one.
        ''' </summary>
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

End Module
