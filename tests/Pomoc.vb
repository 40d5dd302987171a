''' <summary>
''' Drives the program as its user does: Form1's default instance on screen, its buttons and the
''' dialogs they open, against a temporary company file of the Optima stand-in.
''' </summary>
Public Module Pomoc
    Public ReadOnly Dane As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "Dane")

    Public Function Okno() As Form1
        Dim F = Global.JK_RALMEBEX2OPT.My.MyProject.Forms.Form1
        If Not F.Visible Then
            F.Show()
            ' Messages go to the status window and the log, not to a message box that waits.
            JK_Bibliotekax_4.JK_Module1._Bledy_Do_Komunikatu = False
        End If
        Return F
    End Function

    ''' <summary>
    ''' A new Form1, as after a restart of the program.
    ''' </summary>
    Public Function NoweOkno() As Form1
        Global.JK_RALMEBEX2OPT.My.MyProject.Forms.Form1 = Nothing
        Return Okno()
    End Function

    ''' <summary>
    ''' Runs Wywolanie, which opens a modal dialog, and hands the dialog to Akcja.
    ''' </summary>
    Public Sub PodczasDialogu(Wywolanie As Action, Akcja As Action(Of Form))
        Dim T As New Timer With {.Interval = 100}
        AddHandler T.Tick, Sub()
                               Dim Dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(F) F.Modal)
                               If Dialog IsNot Nothing Then
                                   T.Stop()
                                   Akcja(Dialog)
                               End If
                           End Sub
        T.Start()
        Wywolanie()
        T.Dispose()
    End Sub

    Public Function Kontrolki(Rodzic As Control) As IEnumerable(Of Control)
        Return Rodzic.Controls.Cast(Of Control).SelectMany(Function(K) {K}.Concat(Kontrolki(K)))
    End Function

    Public Sub Kliknij(Rodzic As Control, Tekst As String)
        Kontrolki(Rodzic).OfType(Of Button).First(Function(B) B.Text = Tekst).PerformClick()
    End Sub

    ''' <summary>
    ''' "Otwórz plik", the file typed into the dialog and Open (Nothing: Cancel).
    ''' </summary>
    Public Sub OtworzPlik(Plik As String)
        JK_Bibliotekax_4.Form_Status_Kasuj_Poprzedne_Statusy()
        PodczasDialogu(Sub() Okno().Button_Wczytaj.PerformClick(),
                       Sub(Dialog)
                           If Plik Is Nothing Then
                               Kliknij(Dialog, "Cancel")
                           Else
                               Kontrolki(Dialog).OfType(Of ComboBox).First(Function(K) K.Text = "*.xml").Text = Plik
                               Kliknij(Dialog, "Open")
                           End If
                       End Sub)
    End Sub

    Public Function Probka() As XDocument
        Return XDocument.Load(Path.Combine(Dane, "ralmebex.xml"))
    End Function

    Public Function Wczytaj(Dok As XDocument) As Boolean
        JK_Bibliotekax_4.Form_Status_Kasuj_Poprzedne_Statusy()
        Return Okno().Grupa_RALMEBEX_Handel_SA(Dok.ToString)
    End Function

    Public Function Status() As String
        Return If(Application.OpenForms("Form_Status")?.Controls(0).Text, "")
    End Function

    ''' <summary>
    ''' A fresh copy of the starting company, used by the next login.
    ''' </summary>
    Public Function NowaFirma() As String
        Dim Firma = Path.Combine(Path.GetTempPath(), "Firma_" & Guid.NewGuid.ToString("N") & ".xml")
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "Firma.xml"), Firma)
        Environment.SetEnvironmentVariable("OPTIMA_FIRMA", Firma)
        Return Firma
    End Function

    Public Function Zapisy(Firma As String, Rodzaj As String) As List(Of XElement)
        Return XDocument.Load(Firma).Root.Descendants(Rodzaj).ToList
    End Function
End Module

<SetUpFixture>
Public Class Przygotowanie
    <OneTimeSetUp>
    Public Sub Start()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pl-PL")
        NowaFirma()
    End Sub
End Class
