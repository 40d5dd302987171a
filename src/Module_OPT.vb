' Creates contractor records through a late-bound CDNBase application object and falls back to a
' shared placeholder contractor when a record cannot be created. JK_OPT_Dodaj_KNT cleans the NIP,
' opens a fresh session from JK_OPT_Login, validates the NIP, fills a new record from the first
' address, saves it and reloads it by akronim. On an invalid NIP, a missing NIP and akronim, or
' any exception, it returns JK_OPT_Uzyj_KNT_Nieokreslony instead. JK_OPT_Login must be assigned
' before either function runs, since both call CreateSession on it.
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.IO.StreamReader

Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.Module_Sesja
Imports JK_RALMEBEX2OPT.Module1


Public Module Module_OPT
    Public JK_OPT_Application As CDNBase.Application = New CDNBase.ApplicationClass

    Public JK_OPT_Sesja As Object
    Public JK_OPT_Login As Object

#Region "Kontrahent nieokreslony"

    ''' <summary>
    ''' Cached placeholder contractor, Nothing until its first lookup; afterwards every caller gets
    ''' this same object.
    ''' </summary>
    Public JK_OPT_Nieokreslony = Nothing

    Public Function JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt As _KONTRAHENT)

        ' The lookup by Knt_Kod runs only once, in the session opened on that first call.
        If IsNothing(JK_OPT_Nieokreslony) Then
            Dim mySession = JK_OPT_Login.CreateSession()
            JK_OPT_Nieokreslony = mySession.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='!NIEOKREŚLONY!'")
        End If

        ' This copies the reference, not the record, so a later call overwrites the fields an
        ' earlier caller received.
        Dim pom_kontrahent_nowy As Object = JK_OPT_Nieokreslony
        pom_kontrahent_nowy.NipE = pom_knt.ADRESY(0).NIP
        pom_kontrahent_nowy.KrajISO = pom_knt.KRAJ_ISO
        ' The trim and upper-case make any casing of "tak" give 1; the & "" turns Nothing into an
        ' empty string.
        pom_kontrahent_nowy.Finalny = IIf((pom_knt.FINALNY & "").Trim.ToUpper = "TAK", 1, 0)
        pom_kontrahent_nowy.Nazwa1 = pom_knt.ADRESY(0).NAZWA1
        pom_kontrahent_nowy.Nazwa2 = pom_knt.ADRESY(0).NAZWA2
        pom_kontrahent_nowy.Nazwa3 = pom_knt.ADRESY(0).NAZWA3
        pom_kontrahent_nowy.Adres.Dodatkowe = pom_knt.ADRESY(0).DODATKOWE
        pom_kontrahent_nowy.Pesel = pom_knt.ADRESY(0).PESEL
        pom_kontrahent_nowy.Regon = pom_knt.ADRESY(0).REGON
        pom_kontrahent_nowy.Adres.Ulica = pom_knt.ADRESY(0).ULICA
        pom_kontrahent_nowy.Adres.NrDomu = pom_knt.ADRESY(0).NR_DOMU
        pom_kontrahent_nowy.Adres.NrLokalu = pom_knt.ADRESY(0).NR_LOKALU
        pom_kontrahent_nowy.Adres.KodPocztowyZKreska = pom_knt.ADRESY(0).KOD_POCZTOWY
        pom_kontrahent_nowy.Adres.Miasto = pom_knt.ADRESY(0).MIASTO
        pom_kontrahent_nowy.Adres.Kraj = pom_knt.ADRESY(0).KRAJ
        pom_kontrahent_nowy.Telefon = pom_knt.ADRESY(0).TELEFON1
        pom_kontrahent_nowy.Telefon2 = pom_knt.ADRESY(0).TELEFON2

        Return pom_kontrahent_nowy
    End Function

    Public Function JK_OPT_Dodaj_KNT(pom_knt As _KONTRAHENT)

        Dim pom_kontrahent As Object

        Dim pom_NipE As String
        ' Removes spaces and hyphens and treats a missing NIP as empty, so "123-456 78 90" becomes
        ' "1234567890".
        pom_NipE = If(pom_knt.ADRESY(0).NIP, "")
        pom_NipE = pom_NipE.Replace(" ", "").Replace("-", "").Trim()

        ' An akronim alone is enough to try creating the record.
        If pom_NipE <> "" Or (pom_knt.AKRONIM & "").Trim <> "" Then

            Try
                Dim mySession = JK_OPT_Login.CreateSession()
                Dim pom_kontrahenci = mySession.CreateObject("CDN.Kontrahenci")

                pom_kontrahent = pom_kontrahenci.addNew()

                ' SprawdzNIP returning 0 is the only case treated as an invalid NIP.
                Dim pom_wynik_NIP = pom_kontrahent.NumerNIP.SprawdzNIP("", pom_NipE)

                If pom_wynik_NIP = 0 Then
                    Form_Status_Dodaj_Opis("#PBłędny NIP: " & pom_NipE & " !|Akronimem kontrahenta będzie: !NIEOKREŚLONY!", False, "", False, False)
                    pom_NipE = ""
                    ' The record from addNew is left unsaved, and the placeholder is returned
                    ' instead.
                    pom_kontrahent = JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt)
                Else
                    pom_kontrahent.Akronim = pom_knt.AKRONIM
                    pom_kontrahent.NipE = pom_NipE
                    pom_kontrahent.KrajISO = pom_knt.KRAJ_ISO
                    pom_kontrahent.Finalny = IIf((pom_knt.FINALNY & "").Trim.ToUpper = "TAK", 1, 0)
                    pom_kontrahent.Nazwa1 = pom_knt.ADRESY(0).NAZWA1
                    pom_kontrahent.Nazwa2 = pom_knt.ADRESY(0).NAZWA2
                    pom_kontrahent.Nazwa3 = pom_knt.ADRESY(0).NAZWA3
                    pom_kontrahent.Adres.Dodatkowe = pom_knt.ADRESY(0).DODATKOWE
                    pom_kontrahent.Pesel = pom_knt.ADRESY(0).PESEL
                    pom_kontrahent.Regon = pom_knt.ADRESY(0).REGON
                    pom_kontrahent.Adres.Ulica = pom_knt.ADRESY(0).ULICA
                    pom_kontrahent.Adres.NrDomu = pom_knt.ADRESY(0).NR_DOMU
                    pom_kontrahent.Adres.NrLokalu = pom_knt.ADRESY(0).NR_LOKALU
                    pom_kontrahent.Adres.KodPocztowyZKreska = pom_knt.ADRESY(0).KOD_POCZTOWY
                    pom_kontrahent.Adres.Miasto = pom_knt.ADRESY(0).MIASTO
                    pom_kontrahent.Adres.Kraj = pom_knt.ADRESY(0).KRAJ
                    pom_kontrahent.Telefon = pom_knt.ADRESY(0).TELEFON1
                    pom_kontrahent.Telefon2 = pom_knt.ADRESY(0).TELEFON2

                    ' The save must come before the reload below, or the lookup by akronim would
                    ' not find the new record.
                    mySession.Save()

                    Form_Status_Dodaj_Opis("#PDodano kontrahenta: " & pom_kontrahent.Nazwa1 & " , NIP: " & pom_NipE, False, "", False, False)

                    ' Doubling single quotes keeps the filter valid, so O'Neil becomes O''Neil.
                    pom_kontrahent = mySession.CreateObject("CDN.Kontrahenci").Item("Knt_Kod='" & Replace(CStr(pom_kontrahent.Akronim), "'", "''") & "'")

                End If

            Catch ex As Exception
                ' Any failure in the try block, including the save or the reload, ends here with
                ' the placeholder.
                Form_Status_Dodaj_Opis("#PBłąd dodawania kontrahenta: " & pom_knt.ADRESY(0).NAZWA1 & " , NIP: " & pom_NipE & "|Użyję kontrahenta: !NIEOKREŚLONY!", False, "", False, False)
                pom_kontrahent = JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt)
            End Try

        Else
            Form_Status_Dodaj_Opis("#PBłąd dodawania kontrahenta (brak NIP-u): " & pom_knt.ADRESY(0).NAZWA1 & "|Użyję kontrahenta: !NIEOKREŚLONY!", False, "", False, False)
            pom_kontrahent = JK_OPT_Uzyj_KNT_Nieokreslony(pom_knt)
        End If

        ' The result is either the reloaded new record or the shared placeholder.
        Return pom_kontrahent
    End Function


#End Region

End Module
