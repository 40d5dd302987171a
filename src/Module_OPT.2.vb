Imports JK_Bibliotekax_4

Public Module Module_OPT
    '========================================================================
    '================   M O D U L   F U N K C J I   OPTIMY  =================
    '========================================================================
    Public JK_OPT_Application As New CDNBase.Application
    Public JK_OPT_Sesja
    Public JK_OPT_Login
    ''' <summary>
    ''' Loaded once and then shared. Each fallback call overwrites this same object's fields with
    ''' the latest customer's data.
    ''' </summary>
    Public JK_OPT_Nieokreslony = Nothing

    '========================================================================
    '================   K O N T R A H E N T   N I E O K R E S L O N Y   =====
    '========================================================================
    Public Function JK_OPT_Uzyj_KNT_Nieokreslony(ByVal pom_knt As _KONTRAHENT)
        Dim tmp_knt
        ' The first call opens a session and finds the contractor by its code. Later calls reuse
        ' that cached object and session.
        If IsNothing(JK_OPT_Nieokreslony) Then
            JK_OPT_Sesja = JK_OPT_Login.CreateSession
            JK_OPT_Nieokreslony = JK_OPT_Sesja.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='!NIEOKREŚLONY!'")
        End If

        tmp_knt = Type.GetType("CDNHeal.Kontrahent")
        tmp_knt = JK_OPT_Nieokreslony
        ' Only the first address is used, so ADRESY must hold at least one entry.
        tmp_knt.NipE = pom_knt.ADRESY(0).NIP
        tmp_knt.KrajISO = pom_knt.KRAJ_ISO
        ' Case and surrounding spaces are ignored, so " Tak " gives 1 and anything else gives 0.
        tmp_knt.Finalny = IIf(pom_knt.FINALNY.ToString.Trim.ToUpper = "TAK", 1, 0)
        tmp_knt.Nazwa1 = pom_knt.ADRESY(0).NAZWA1
        tmp_knt.Nazwa2 = pom_knt.ADRESY(0).NAZWA2
        tmp_knt.Nazwa3 = pom_knt.ADRESY(0).NAZWA3
        tmp_knt.Adres.Dodatkowe = pom_knt.ADRESY(0).DODATKOWE
        tmp_knt.Pesel = pom_knt.ADRESY(0).PESEL
        tmp_knt.Regon = pom_knt.ADRESY(0).REGON
        tmp_knt.Adres.Ulica = pom_knt.ADRESY(0).ULICA
        tmp_knt.Adres.NrDomu = pom_knt.ADRESY(0).NR_DOMU
        tmp_knt.Adres.NrLokalu = pom_knt.ADRESY(0).NR_LOKALU
        tmp_knt.Adres.KodPocztowyZKreska = pom_knt.ADRESY(0).KOD_POCZTOWY
        tmp_knt.Adres.Miasto = pom_knt.ADRESY(0).MIASTO
        tmp_knt.Adres.Kraj = pom_knt.ADRESY(0).KRAJ
        tmp_knt.Telefon = pom_knt.ADRESY(0).TELEFON1
        tmp_knt.Telefon2 = pom_knt.ADRESY(0).TELEFON2

        Return (tmp_knt)
    End Function

    '========================================================================
    '================   D O D A J   K O N T R A H E N T A   ==================
    '========================================================================
    Public Function JK_OPT_Dodaj_KNT(ByVal pom_knt As _KONTRAHENT)
        Dim tmp_knt
        tmp_knt = Type.GetType("CDNHeal.Kontrahent")
        Dim test_nip As String
        ' Appending "" turns Nothing into an empty string. Spaces and dashes are stripped, so
        ' "123-456-32-18" becomes "1234563218".
        test_nip = (pom_knt.ADRESY(0).NIP & "").ToString.Replace(" ", "").Replace("-", "").Trim
        ' Goes on when either the NIP or the acronym is non-empty. Only both being empty goes
        ' straight to the shared contractor.
        If Not test_nip = "" Or Not pom_knt.AKRONIM.Trim = "" Then
            Try
                Dim Sesja_JK_OPT
                Dim CDN_Kontrahent
                Sesja_JK_OPT = JK_OPT_Login.CreateSession
                CDN_Kontrahent = Sesja_JK_OPT.CreateObject("CDN.Kontrahenci")
                tmp_knt = CDN_Kontrahent.addNew

                ' A result of 0 is treated as an invalid NIP. The new record is not filled or
                ' saved, and the shared contractor is returned.
                If tmp_knt.NumerNIP.SprawdzNIP("", test_nip) = 0 Then
                    Form_Status_Dodaj_Opis("#PBłędny NIP: " & test_nip & " !|Akronimem kontrahenta będzie: !NIEOKREŚLONY!")
                    test_nip = ""
                    tmp_knt = JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt)
                Else
                    tmp_knt.Akronim = pom_knt.AKRONIM
                    tmp_knt.NipE = test_nip
                    tmp_knt.KrajISO = pom_knt.KRAJ_ISO
                    tmp_knt.Finalny = IIf(pom_knt.FINALNY.ToString.Trim.ToUpper = "TAK", 1, 0)
                    tmp_knt.Nazwa1 = pom_knt.ADRESY(0).NAZWA1
                    tmp_knt.Nazwa2 = pom_knt.ADRESY(0).NAZWA2
                    tmp_knt.Nazwa3 = pom_knt.ADRESY(0).NAZWA3
                    tmp_knt.Adres.Dodatkowe = pom_knt.ADRESY(0).DODATKOWE
                    tmp_knt.Pesel = pom_knt.ADRESY(0).PESEL
                    tmp_knt.Regon = pom_knt.ADRESY(0).REGON
                    tmp_knt.Adres.Ulica = pom_knt.ADRESY(0).ULICA
                    tmp_knt.Adres.NrDomu = pom_knt.ADRESY(0).NR_DOMU
                    tmp_knt.Adres.NrLokalu = pom_knt.ADRESY(0).NR_LOKALU
                    tmp_knt.Adres.KodPocztowyZKreska = pom_knt.ADRESY(0).KOD_POCZTOWY
                    tmp_knt.Adres.Miasto = pom_knt.ADRESY(0).MIASTO
                    tmp_knt.Adres.Kraj = pom_knt.ADRESY(0).KRAJ
                    tmp_knt.Telefon = pom_knt.ADRESY(0).TELEFON1
                    tmp_knt.Telefon2 = pom_knt.ADRESY(0).TELEFON2
                    ' The session is saved before the re-read below so that the lookup can find
                    ' the new record.
                    Sesja_JK_OPT.Save()
                    Form_Status_Dodaj_Opis("#PDodano kontrahenta: " & tmp_knt.Nazwa1 & " , NIP: " & test_nip)

                    ' Re-reads the saved record by its code so the caller gets the stored
                    ' contractor. Single quotes are doubled so an acronym such as O'Neil stays
                    ' inside the filter string.
                    tmp_knt = Sesja_JK_OPT.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & Replace(CStr(tmp_knt.Akronim), "'", "''") & "'")
                End If
            Catch ex As Exception
                Form_Status_Dodaj_Opis("#PBłąd dodawania kontrahenta: " & pom_knt.ADRESY(0).NAZWA1 & " , NIP: " & test_nip & "|Użyję kontrahenta: !NIEOKREŚLONY!")
                tmp_knt = JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt)
            End Try
        Else
            Form_Status_Dodaj_Opis("#PBłąd dodawania kontrahenta (brak NIP-u): " & pom_knt.ADRESY(0).NAZWA1 & "|Użyję kontrahenta: !NIEOKREŚLONY!")
            tmp_knt = JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt)
        End If
        Return (tmp_knt)
    End Function

End Module
