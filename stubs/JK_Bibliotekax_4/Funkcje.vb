' Small working replacement for the author's shared library JK_Bibliotekax_4: helper functions,
' memory reduction and the licence, which here is always the demo one.
Public Module Module_JK_Funkcje
    ''' <summary>
    ''' The empty debug hook.
    ''' </summary>
    Public Sub oo()
    End Sub

    ''' <summary>
    ''' Scrambles a text: each character's code shifted by a rolling key, written as hex. Only the
    ''' scrambling direction exists here.
    ''' </summary>
    Public Function JK_Kr(Tekst As String, Szyfruj As Boolean) As String
        If Not Szyfruj Then Throw New NotSupportedException("JK_Kr: only scrambling is available.")
        Return String.Concat(Tekst.Select(Function(Znak, I) (AscW(Znak) Xor (I * 37 + 11) Mod 256).ToString("X4")))
    End Function
End Module

Public Module JK_Reduktor_Pamieci
    Public Sub JK_Redukuj_Pamiec()
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub
End Module

''' <summary>
''' No licence can be had here: this is always the demo version.
''' </summary>
Public Module Module_JK_Licencja
    Public ReadOnly Property _Czy_Wersja_Demo As Boolean = True
    Public ReadOnly Property _Licencja_Wersja As String = "Wersja DEMO"
End Module
