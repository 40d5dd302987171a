Imports JK_Bibliotekax_4.Module_JK_Funkcje
Partial Public Module Module1

End Module
