' Stand-in for the Optima program's object API (namespace CDNBase): the application, the login
' and the sessions. Optima is a host program and is not rebuilt here; the company's data lives in
' one readable XML file (OPTIMA_FIRMA, else Firma.xml beside the program).
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions

Namespace CDNBase

    Public Class Application
        ''' <summary>
        ''' Opens the company: its file must exist and be readable. Firma is the file's path;
        ''' Nothing takes OPTIMA_FIRMA, else Firma.xml beside the program.
        ''' </summary>
        Public Function Login(Optional Firma As String = Nothing) As Login
            If String.IsNullOrEmpty(Firma) Then Firma = Environment.GetEnvironmentVariable("OPTIMA_FIRMA")
            If String.IsNullOrEmpty(Firma) Then Firma = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Firma.xml")
            XDocument.Load(Firma)
            Return New Login With {.Plik = Firma}
        End Function
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Login
        Friend Plik As String
        Private Wylogowany As Boolean

        Public Function CreateSession() As Session
            If Wylogowany Then Throw New InvalidOperationException("Wylogowano z firmy.")
            Return New Session With {.Plik = Plik}
        End Function

        Public Sub Logout()
            Wylogowany = True
        End Sub
    End Class

    ''' <summary>
    ''' Objects added in a session reach the company file only when the session is saved.
    ''' </summary>
    Public Class Session
        Friend Plik As String
        Friend ReadOnly Nowe As New List(Of Object)

        Public Function CreateObject(Nazwa As String) As Object
            Select Case Nazwa
                Case "CDN.Kontrahenci" : Return New CDNHeal.Kontrahenci With {.Sesja = Me}
                Case "CDN.RejestryVat" : Return New CDNRVAT.RejestryVat With {.Sesja = Me}
                Case "CDN.FormyPlatnosci" : Return New CDNHeal.FormyPlatnosci With {.Sesja = Me}
            End Select
            Throw New ArgumentException("Nieznany obiekt: " & Nazwa)
        End Function

        Public Sub Save()
            Dim Dok = XDocument.Load(Plik)
            For Each Obiekt In Nowe
                Dok.Root.Element(If(TypeOf Obiekt Is CDNRVAT.VAT, "RejestryVat", "Kontrahenci")).Add(Firma.DoXml(Obiekt))
            Next
            Dok.Save(Plik)
            Nowe.Clear()
        End Sub
    End Class

    ''' <summary>
    ''' The company file: filters such as Knt_Kod='O''Neil' and the objects written as elements,
    ''' one attribute per public field.
    ''' </summary>
    Friend Module Firma
        Private ReadOnly Kolumny As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {"Knt_Kod", "Akronim"}, {"Knt_Nip", "NipE"}, {"FPl_Nazwa", "Nazwa"}}

        Friend Function Znajdz(Plik As String, Rodzaj As String, Filtr As String) As XElement
            Dim M = Regex.Match(Filtr, "^\s*(\w+)\s*=\s*'(.*)'\s*$")
            If Not M.Success OrElse Not Kolumny.ContainsKey(M.Groups(1).Value) Then Throw New ArgumentException("Nieobsługiwany filtr: " & Filtr)
            Dim Wartosc = M.Groups(2).Value.Replace("''", "'")
            Dim Znaleziony = XDocument.Load(Plik).Root.Descendants(Rodzaj).FirstOrDefault(
                Function(E) String.Equals(CStr(E.Attribute(Kolumny(M.Groups(1).Value))), Wartosc, StringComparison.OrdinalIgnoreCase))
            If Znaleziony Is Nothing Then Throw New KeyNotFoundException("Brak w firmie: " & Filtr)
            Return Znaleziony
        End Function

        Friend Function DoXml(Obiekt As Object, Optional Nazwa As String = Nothing) As XElement
            Dim Element As New XElement(If(Nazwa, Obiekt.GetType.Name))
            For Each Pole In Obiekt.GetType.GetFields()
                Dim Wartosc = Pole.GetValue(Obiekt)
                If Wartosc Is Nothing Then
                ElseIf Type.GetTypeCode(Pole.FieldType) <> TypeCode.Object Then
                    Element.SetAttributeValue(Pole.Name, Wartosc)
                ElseIf TypeOf Wartosc Is IEnumerable Then
                    Element.Add(New XElement(Pole.Name, From E In CType(Wartosc, IEnumerable).Cast(Of Object) Select DoXml(E)))
                Else
                    Element.Add(DoXml(Wartosc, Pole.Name))
                End If
            Next
            Return Element
        End Function

        Friend Function ZXml(Element As XElement, Obiekt As Object) As Object
            For Each Pole In Obiekt.GetType.GetFields()
                Dim Atrybut = Element.Attribute(Pole.Name)
                If Atrybut IsNot Nothing Then
                    Pole.SetValue(Obiekt, Convert.ChangeType(Atrybut.Value, Pole.FieldType, CultureInfo.InvariantCulture))
                ElseIf Element.Element(Pole.Name) IsNot Nothing AndAlso Pole.GetValue(Obiekt) IsNot Nothing Then
                    ZXml(Element.Element(Pole.Name), Pole.GetValue(Obiekt))
                End If
            Next
            Return Obiekt
        End Function
    End Module

End Namespace
