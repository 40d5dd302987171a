' Small working replacement for the author's shared library JK_Bibliotekax_4: the program's extra
' settings, kept in the user's registry, and where errors are reported.
Imports Microsoft.Win32

Public Module JK_Module1
    Public MyApp_Par_Dodatkowe As New JK_Struktury.MyApp_Par_Dodatkowe_Class
    Public _Bledy_Do_Komunikatu As Boolean
    Public _Bledy_Do_Logu As Boolean
    Public _Bledy_Do_Statusu As Boolean
End Module

Public Module JK_Struktury
    Public Class MyApp_Par_Dodatkowe_Class
        Public ReadOnly Lista As New List(Of Par_Dodatkowy)

        ''' <summary>
        ''' Registers a setting with its default; a name registered again replaces the entry.
        ''' Flaga and Opis are not used by this replacement.
        ''' </summary>
        Public Sub AddNew(Flaga As Boolean, Nazwa As String, Domyslna As String, Optional Opis As String = "",
                          Optional Typ As Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow = Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.TextBox,
                          Optional Elementy() As String = Nothing)
            Lista.RemoveAll(Function(P) P.Nazwa = Nazwa)
            Lista.Add(New Par_Dodatkowy With {.Nazwa = Nazwa, .Domyslna = Domyslna, .Typ = Typ, .Elementy = Elementy})
        End Sub

        Public Class Par_Dodatkowy
            Public Enum MyApp_Par_Dodatkowe_Enum_Typ_Elementow
                TextBox
                ComboBox
            End Enum

            Public Nazwa As String
            Public Domyslna As String
            Public Typ As MyApp_Par_Dodatkowe_Enum_Typ_Elementow
            Public Elementy() As String
        End Class
    End Class
End Module

''' <summary>
''' Settings under HKEY_CURRENT_USER\Software\JK_Bibliotekax_4\ and the program's name. The
''' Boolean arguments are not used by this replacement.
''' </summary>
Public Module JK_Rejestry
    Private Function Klucz() As RegistryKey
        Return Registry.CurrentUser.CreateSubKey("Software\JK_Bibliotekax_4\" & Application.ProductName)
    End Function

    ''' <summary>
    ''' The saved value, else the default registered with AddNew, else "".
    ''' </summary>
    Public Function Rejestr_Odczytaj(Nazwa As String, Flaga As Boolean) As String
        Dim Par = MyApp_Par_Dodatkowe.Lista.Find(Function(P) P.Nazwa = Nazwa)
        Using K = Klucz()
            Return K.GetValue(Nazwa, If(Par Is Nothing, "", Par.Domyslna)).ToString
        End Using
    End Function

    Public Sub Rejestr_Zapisz(Nazwa As String, Wartosc As String, Flaga As Boolean)
        Using K = Klucz()
            K.SetValue(Nazwa, Wartosc)
        End Using
    End Sub
End Module
