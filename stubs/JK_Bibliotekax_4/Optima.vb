' Small working replacement for the author's shared library JK_Bibliotekax_4: the connection to
' the Optima company, through the Optima stand-in (stubs/Optima).
Public Module Module_JK_Tabele
    Public _Wspolpraca_Z_Optima As Boolean
    Public _Sprawdzac_Wersje As Boolean
    Public _Czy_Jest_SQL As Boolean

    ''' <summary>
    ''' Opens the Optima company: Forma.Tag is True, or False after a message when it cannot be
    ''' opened. The other arguments are not used by this replacement.
    ''' </summary>
    Public Sub Ustal_Connection(Forma As Form, A As Boolean, Typy As String, B As Boolean)
        Try
            Call New CDNBase.Application().Login().Logout()
            Forma.Tag = True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Brak połączenia z firmą Optimy", ex.Message)
            Forma.Tag = False
        End Try
    End Sub
End Module

Public Module JK_Module_Optima
    Private Ostatni_Login As CDNBase.Login

    ''' <summary>
    ''' Logs in to the company (Firma: its file, Nothing for the default) through Aplikacja and
    ''' hands the login back in Login. Typy is not used by this replacement.
    ''' </summary>
    Public Function JK_CDN_Logowanie_OPT(Typy As String, Firma As String, Aplikacja As CDNBase.Application, ByRef Login As Object) As Boolean
        Try
            Ostatni_Login = Aplikacja.Login(Firma)
            Login = Ostatni_Login
            Return True
        Catch ex As Exception
            JK_Komunikat(_Tlo.Blad, _Ikona.Blad, "Błąd logowania do Optimy", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Logs out; Nothing is the login made by JK_CDN_Logowanie_OPT.
    ''' </summary>
    Public Sub Wylogowanie(Login As CDNBase.Login, A As Boolean)
        If Login Is Nothing Then Login = Ostatni_Login
        If Login IsNot Nothing Then Login.Logout()
    End Sub
End Module
