Partial Public Module Module1
    ''' <summary>
    ''' DodajKontrahenta indexes by ADRESY(0).NIP, so the NIP of the first address added is the one
    ''' used.
    ''' </summary>
    Public Structure _KONTRAHENT
        Public AKRONIM As String
        Public EKSPORT As String
        Public FINALNY As String
        Public PLATNIK_VAT As String
        Public FORMA_PLATNOSCI As String
        Public KRAJ_ISO As String
        Public ADRESY As List(Of _ADRES)
        Public ALGORYTM As String
        Public Sub DodajAdres(ByVal Adres As _ADRES)
            ' ADRESY stays Nothing until the first DodajAdres call.
            If IsNothing(ADRESY) Then ADRESY = New List(Of _ADRES)
            ADRESY.Add(Adres)
        End Sub

    End Structure


    Public Structure _ADRES
        Public STATUS As String
        Public NAZWA1 As String
        Public NAZWA2 As String
        Public NAZWA3 As String
        Public KRAJ As String
        Public WOJEWODZTWO As String
        Public ULICA As String
        Public NR_DOMU As String
        Public NR_LOKALU As String
        Public MIASTO As String
        Public KOD_POCZTOWY As String
        Public NIP_KRAJ As String
        Public NIP As String
        Public REGON As String
        Public PESEL As String
        Public TELEFON1 As String
        Public TELEFON2 As String
        Public DODATKOWE As String
    End Structure

End Module
