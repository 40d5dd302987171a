' Small working replacement for the author's shared library JK_Bibliotekax_4: messages and the
' status window.
Imports System.IO

Public Module Module_Komunikat
    Public Enum _Tlo
        Informacja
        Blad
    End Enum

    Public Enum _Ikona
        Informacja
        Blad
    End Enum

    ''' <summary>
    ''' '|' in Tekst is a line break. Shown in a message box, the status window and the log file
    ''' beside the program, as the three JK_Module1 flags say.
    ''' </summary>
    Public Sub JK_Komunikat(Tlo As _Tlo, Ikona As _Ikona, Tytul As String, Tekst As String)
        If _Bledy_Do_Statusu Then Form_Status_Dodaj_Opis(If(Tlo = _Tlo.Blad, "#C", "#S") & Tytul & "|" & Tekst)
        If _Bledy_Do_Logu Then
            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "JK_Komunikaty.log"),
                               Now & " " & Tytul & ": " & Tekst.Replace("|", " ") & vbCrLf)
        End If
        If _Bledy_Do_Komunikatu Then
            MessageBox.Show(Tekst.Replace("|", vbCrLf), Tytul, MessageBoxButtons.OK,
                            If(Ikona = _Ikona.Blad, MessageBoxIcon.Error, MessageBoxIcon.Information))
        End If
    End Sub
End Module

Public Module Module_Form_Status
    Private Okno As Form
    Private Opisy As RichTextBox

    ''' <summary>
    ''' Adds lines to the status window, shown without blocking. A leading mark colours the line
    ''' (#C red, #Z green, #P orange, #S grey) and is not shown; '|' breaks the line. The optional
    ''' arguments are not used by this replacement.
    ''' </summary>
    Public Sub Form_Status_Dodaj_Opis(Opis As String, Optional A As Boolean = False, Optional B As String = "",
                                      Optional C As Boolean = False, Optional D As Boolean = False)
        If Okno Is Nothing OrElse Okno.IsDisposed Then
            Opisy = New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True, .BackColor = Color.White}
            Okno = New Form With {.Name = "Form_Status", .Text = "Status", .Size = New Size(600, 400), .ShowInTaskbar = False}
            Okno.Controls.Add(Opisy)
        End If
        Dim Kolor = Color.Black
        Select Case Left(Opis, 2)
            Case "#C" : Kolor = Color.Red
            Case "#Z" : Kolor = Color.Green
            Case "#P" : Kolor = Color.DarkOrange
            Case "#S" : Kolor = Color.Gray
        End Select
        If Kolor <> Color.Black Then Opis = Opis.Substring(2)
        Dim Poczatek = Opisy.TextLength
        Opisy.AppendText(Opis.Replace("|", vbLf) & vbLf)
        Opisy.Select(Poczatek, Opisy.TextLength - Poczatek)
        Opisy.SelectionColor = Kolor
        Okno.Show()
        Okno.Refresh()
    End Sub

    Public Sub Form_Status_Kasuj_Poprzedne_Statusy()
        If Opisy IsNot Nothing Then Opisy.Clear()
    End Sub
End Module
