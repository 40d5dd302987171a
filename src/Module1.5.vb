Partial Public Module Module1

    ''' <summary>
    ''' Being a structure, assigning it copies the header, but the copies share Pozycje once that
    ''' list exists.
    ''' </summary>
    Public Structure _Dokument
        Public Naglowek As _Naglowek
        Public Pozycje As List(Of _Pozycja)
        Public Sub DodajPozycje(ByVal Pozycja As _Pozycja)
            ' Pozycje stays Nothing until the first line is added, so a document without lines has
            ' no list to loop over.
            If IsNothing(Pozycje) Then Pozycje = New List(Of _Pozycja)
            Pozycje.Add(Pozycja)
        End Sub
    End Structure

    Public Structure _Naglowek
        Public KntID As Integer
        Public Nip As String
        Public Akronim As String
        Public Nazwa As String
        Public Adres As String
        Public KodPocztowy As String
        Public Miasto As String
        Public DataSprzedazy As Date
        Public DataWystawienia As Date
        Public Termin As Date
        Public NumerObcy As String
        Public Waluta As String
        Public FormaPlat As String
    End Structure

    Public Structure _Pozycja
        Public KodTowaru As String
        Public Nazwa As String
        Public Ilosc As Double
        Public Cena As Double
        Public StawkaVAT As Double
        Public Opis As String
        Public EAN As String
    End Structure

    Public Structure _Kontrahenci
        Public Kontrahenci As List(Of _KONTRAHENT)
        Public Kontrahenci_Index_NIP As Dictionary(Of String, _KONTRAHENT)
        Public Kontrahenci_Index_Akronim As Dictionary(Of String, _KONTRAHENT)

        ''' <summary>
        ''' Always appends to the list, then indexes by the first address's NIP and by AKRONIM.
        ''' ADRESY must hold at least one address. A NIP or AKRONIM already in an index makes Add
        ''' throw, with the contractor already in the list.
        ''' </summary>
        Public Sub DodajKontrahenta(ByVal Kontrahent As _KONTRAHENT)
            If IsNothing(Kontrahenci) Then
                Kontrahenci = New List(Of _KONTRAHENT)
                Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)
            End If
            Kontrahenci.Add(Kontrahent)
            ' Concat with "" turns Nothing into "", so Trim cannot throw. The key is stored
            ' untrimmed.
            If String.Concat(Kontrahent.ADRESY(0).NIP, "").Trim <> "" Then Kontrahenci_Index_NIP.Add(String.Concat(Kontrahent.ADRESY(0).NIP, ""), Kontrahent)
            If String.Concat(Kontrahent.AKRONIM, "").Trim <> "" Then Kontrahenci_Index_Akronim.Add(String.Concat(Kontrahent.AKRONIM, ""), Kontrahent)
        End Sub
        ''' <summary>
        ''' Chodzi mi o to, zeby kontrahenta dodawc tylko.. jak go brak
        ''' </summary>
        Public Sub DodajKontrahentaJakGoNieMa(ByVal Kontrahent As _KONTRAHENT, Nip As String, Akronim As String)
            ' The contractor is appended every time. Only the index entries are skipped when the
            ' key exists, so the first contractor keeps it. Nothing for Nip or Akronim makes Trim
            ' throw into the Catch.
            Try

                If IsNothing(Kontrahenci) Then
                    Kontrahenci = New List(Of _KONTRAHENT)
                    Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                    Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)

                End If
                Kontrahenci.Add(Kontrahent)
                If Nip.Trim <> "" Then
                    If Not Kontrahenci_Index_NIP.ContainsKey(Nip) Then Kontrahenci_Index_NIP.Add(Nip, Kontrahent)
                End If

                If Akronim.Trim <> "" Then
                    If Not Kontrahenci_Index_Akronim.ContainsKey(Akronim) Then Kontrahenci_Index_Akronim.Add(Akronim, Kontrahent)

                End If
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try

        End Sub
        ''' <summary>
        ''' Exact, case-sensitive match on the stored key. Blank, unknown or Nothing input gives an
        ''' empty contractor whose ADRESY is Nothing.
        ''' </summary>
        Public Function OddajKontrahenta_AKRONIM(ByVal Akronim As String) As _KONTRAHENT
            Try

                Dim Kontrahent As New _KONTRAHENT
                If Akronim.Trim <> "" Then
                    ' Without these collections TryGetValue would throw on a Nothing dictionary.
                    If IsNothing(Kontrahenci) Then
                        Kontrahenci = New List(Of _KONTRAHENT)
                        Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                        Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)

                    End If
                    Kontrahenci_Index_Akronim.TryGetValue(Akronim, Kontrahent)
                End If

                Return Kontrahent
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try

        End Function
        Public Function OddajKontrahenta_NIP(ByVal NIP As String) As _KONTRAHENT
            Try

                Dim Kontrahent As New _KONTRAHENT
                If NIP.Trim <> "" Then
                    If IsNothing(Kontrahenci) Then
                        Kontrahenci = New List(Of _KONTRAHENT)
                        Kontrahenci_Index_NIP = New Dictionary(Of String, _KONTRAHENT)
                        Kontrahenci_Index_Akronim = New Dictionary(Of String, _KONTRAHENT)

                    End If
                    Kontrahenci_Index_NIP.TryGetValue(NIP, Kontrahent)
                End If

                Return Kontrahent
            Catch ex As Exception
                JK_Bibliotekax_4.Module_JK_Funkcje.oo()
            End Try

        End Function

    End Structure
End Module
