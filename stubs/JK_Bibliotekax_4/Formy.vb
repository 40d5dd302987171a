' Small working replacement for the author's shared library JK_Bibliotekax_4: the base form, the
' configuration dialog, the progress window and the buttons' hover highlight.

''' <summary>
''' Base form: a top strip with the options menu (_Form_Opcje) and a bottom strip with TSL_Status.
''' The menu's "Konfiguracja" calls the derived form's Konfiguracja_Call.
''' </summary>
Public Class Form_Pusta
    Inherits Form

    Public SS_Gorny As New StatusStrip With {.Dock = DockStyle.Top}
    Public SS_Dolny As New StatusStrip
    Public TSL_Status As New ToolStripStatusLabel With {.Spring = True}
    Public _Form_Opcje As New ContextMenuStrip

    Public Sub New()
        _Form_Opcje.Items.Add("Konfiguracja", Nothing, Sub() CallByName(Me, "Konfiguracja_Call", CallType.Method))
        SS_Gorny.Items.Add(New ToolStripDropDownButton("Opcje") With {.DropDown = _Form_Opcje})
        SS_Dolny.Items.Add(TSL_Status)
        Controls.Add(SS_Gorny)
        Controls.Add(SS_Dolny)
    End Sub
End Class

''' <summary>
''' Configuration: one row per extra setting, with its saved value; Zapisz saves them all.
''' </summary>
Public Class Form2
    Inherits Form_Pusta

    Public Sub New()
        Text = "Konfiguracja"
        Size = New Size(560, 300)
        SS_Gorny.Visible = False
        Dim Tabela As New TableLayoutPanel With {.Dock = DockStyle.Fill, .ColumnCount = 2, .AutoScroll = True}
        Dim Pola As New List(Of Control)
        For Each Par In MyApp_Par_Dodatkowe.Lista
            Dim Pole As Control = New TextBox
            If Par.Typ = JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox Then
                Pole = New ComboBox
                CType(Pole, ComboBox).Items.AddRange(Par.Elementy)
            End If
            Pole.Name = Par.Nazwa
            Pole.Width = 200
            Pole.Text = Rejestr_Odczytaj(Par.Nazwa, False)
            Tabela.Controls.Add(New Label With {.Text = Par.Nazwa, .AutoSize = True})
            Tabela.Controls.Add(Pole)
            Pola.Add(Pole)
        Next
        Dim Zapisz As New Button With {.Text = "Zapisz", .Dock = DockStyle.Bottom}
        AddHandler Zapisz.Click, Sub()
                                     For Each Pole In Pola
                                         Rejestr_Zapisz(Pole.Name, Pole.Text, False)
                                     Next
                                     Close()
                                 End Sub
        Controls.Add(Zapisz)
        Controls.Add(Tabela)
        Tabela.BringToFront()
    End Sub
End Class

Public Class JK_Progress
    Inherits Form

    Public Label As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter}

    Public Sub New()
        FormBorderStyle = FormBorderStyle.FixedToolWindow
        StartPosition = FormStartPosition.Manual
        ShowInTaskbar = False
        Size = New Size(320, 90)
        Controls.Add(Label)
    End Sub
End Class

Public Module module_jk_progres
    ''' <summary>
    ''' Shows the progress window centred over Forma, without blocking.
    ''' </summary>
    Public Sub JK_Progres_Pokaz_Center_Form(Forma As Form, Progres As JK_Progress)
        Progres.Location = New Point(Forma.Left + (Forma.Width - Progres.Width) \ 2, Forma.Top + (Forma.Height - Progres.Height) \ 2)
        Progres.Show()
        Progres.BringToFront()
        Progres.Refresh()
    End Sub

    Public Sub JK_Progres_Ukryj(Progres As JK_Progress)
        Progres.Hide()
    End Sub
End Module

Public Module JK_Funkcje_Graficzne
    ''' <summary>
    ''' Highlights each of the form's buttons while the mouse is over it.
    ''' </summary>
    Public Sub JK_Dodaj_Handler_MouseEnter_Leave(Forma As Control)
        For Each Kontrolka As Control In Forma.Controls
            If TypeOf Kontrolka Is Button Then
                AddHandler Kontrolka.MouseEnter, Sub(S, E) CType(S, Button).BackColor = Color.LightSkyBlue
                AddHandler Kontrolka.MouseLeave, Sub(S, E) CType(S, Button).ResetBackColor()
            End If
            JK_Dodaj_Handler_MouseEnter_Leave(Kontrolka)
        Next
    End Sub
End Module
