' Builds the main window of an XML import tool. The constructor registers five user parameters,
' sets library flags and calls Ustal_Connection, and Load copies the stored parameters into shared
' settings. Wczytaj_PLIK reads a chosen XML file as text and hands it to Grupa_RALMEBEX_Handel_SA.
' That function refills the shared JK_Kontrahenci and JK_Rejestry holders with contractors and VAT
' registers, and Wczytaj_PLIK then mirrors both holders into two grids. The import button is
' enabled only when parsing finishes; clicking it logs in through JK_Module_Optima and calls
' Module_OPT1 to write contractors first and registers second.
Imports System.Text
Imports System.Xml
Imports JK_Bibliotekax_4
Imports JK_Bibliotekax_4.JK_Funkcje_Graficzne
Imports JK_Bibliotekax_4.JK_Module_Optima
Imports JK_Bibliotekax_4.JK_Rejestry
Imports JK_Bibliotekax_4.Module_Form_Status
Imports JK_Bibliotekax_4.Module_JK_Funkcje
Imports JK_Bibliotekax_4.Module_JK_Licencja
Imports JK_Bibliotekax_4.Module_JK_Tabele
Imports JK_Bibliotekax_4.Module_Komunikat
Imports JK_Bibliotekax_4.module_jk_progres

''' <summary>
''' The form keeps no parsed data of its own. Everything read from a file lives in the shared
''' holders, and the form only displays it and starts the export.
''' </summary>
Public Class Form1

    Public GenerujDokumenty_BLAD As Boolean = False
    ''' <summary>
    ''' This public flag is True from construction until Form1_Load has read the NIP/akronim
    ''' preference, and False from then on.
    ''' </summary>
    Public _load As Boolean = True

    ''' <summary>
    ''' Steps run in a fixed order: designer controls, then parameter registration, then library
    ''' flags, then the connection, then the Tag check. The flags must be in place before
    ''' Ustal_Connection runs, and the Tag check can only pass after that call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Registers a ComboBox parameter limited to Nip or Akronim, with NIP as the default. The
        ' label text is also the key that Form1_Load reads back through Rejestr_Odczytaj, so the
        ' two strings must stay character for character identical.
        JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Szukaj najpierw: <Nip/Akronim>", "NIP", "", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, New String() {"Nip", "Akronim"})
        ' These three payment-form parameters have the defaults gotówka, gotówka MR and przelew.
        ' Form1_Load reads them back into Forma_Platnosci, Forma_Platnosci_Ustalona and
        ' Forma_Platnosci_Sprzedaz_Przelewowe, using these same labels as lookup keys.
        JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Ustalona forma płatności do podmiany", "gotówka")
        JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Podstawiana forma płatności", "gotówka MR")
        JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Forma płatności dla sprzedażowych faktur przelewowych", "przelew")
        JK_Module1.MyApp_Par_Dodatkowe.AddNew(False, "Importuj paragony", "Nie", "", JK_Struktury.MyApp_Par_Dodatkowe_Class.Par_Dodatkowy.MyApp_Par_Dodatkowe_Enum_Typ_Elementow.ComboBox, New String() {"Tak", "Nie"})

        ' Passes the whole form to the library helper that attaches MouseEnter/MouseLeave
        ' handlers. It must come after InitializeComponent so that the designer-created controls
        ' already exist when they are walked.
        JK_Funkcje_Graficzne.JK_Dodaj_Handler_MouseEnter_Leave(Me)

        ' Library-wide switches for this run: _Wspolpraca_Z_Optima and _Czy_Jest_SQL are turned on
        ' and _Sprawdzac_Wersje is turned off. They are set before Ustal_Connection so the
        ' connection step sees them.
        Module_JK_Tabele._Wspolpraca_Z_Optima = True
        Module_JK_Tabele._Sprawdzac_Wersje = False
        Module_JK_Tabele._Czy_Jest_SQL = True
        ' All three _Bledy_Do_* reporting flags are switched on before the first library call that
        ' could report an error.
        JK_Module1._Bledy_Do_Komunikatu = True
        JK_Module1._Bledy_Do_Logu = True
        JK_Module1._Bledy_Do_Statusu = True

        ' Uses the same "KB;KP" type list that Button_Zapisz_Click later passes to the login
        ' helper. The form itself is passed in as the first argument.
        Module_JK_Tabele.Ustal_Connection(Me, True, "KB;KP", True)

        ' Tag starts as Nothing, which compares equal to False. The process therefore stops here
        ' with End unless one of the calls above that received Me stored a true value in Tag. When
        ' that happens, Load never runs.
        If Tag = False Then End
    End Sub

    ''' <summary>
    ''' Shows both status strips and sets the window title. It then copies the stored parameters
    ''' into the shared settings that later parsing and export read, including _Szukaj_Najpierw_NIP.
    ''' That flag is True only when the stored value, once trimmed and upper-cased, equals NIP: "
    ''' nip " gives True, while "Akronim" or an empty value gives False.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim _test = _Czy_Wersja_Demo

        SS_Dolny.Visible = True
        SS_Gorny.Visible = True
        ' Stores, under the Parametry2 key, a string built from the current time with 12345
        ' appended and passed twice through JK_Kr. The trailing False is the same flag the reads
        ' below pass.
        Rejestr_Zapisz("Parametry2", JK_Kr(JK_Kr(Now.ToString & 12345, True), True), False)

        ' The title shows the licence edition from _Licencja_Wersja followed by the assembly
        ' version from My.Application.Info.
        Text = "Import z XML do Optimy [" & _Licencja_Wersja & " ver." & My.Application.Info.Version.ToString & "]"

        ' przy wczytywaniu pliku decydujemy o szukaniu kontrachenta
        _Szukaj_Najpierw_NIP = Rejestr_Odczytaj("Szukaj najpierw: <Nip/Akronim>", False).ToString.Trim.ToUpper = "NIP"

        ' Cleared after the NIP preference is read but before the status label and payment
        ' settings are set. Anything that checks _load during those last steps already sees the
        ' form as loaded.
        _load = False

        TSL_Status.Visible = True
        TSL_Status.Text = ""

        ' Keys match the labels registered in the constructor. Each value is trimmed, so spaces
        ' typed around a payment form in the configuration are dropped before the settings are
        ' used.
        Forma_Platnosci = Rejestr_Odczytaj("Ustalona forma płatności do podmiany", False).ToString.Trim
        Forma_Platnosci_Ustalona = Rejestr_Odczytaj("Podstawiana forma płatności", False).ToString.Trim
        Forma_Platnosci_Sprzedaz_Przelewowe = Rejestr_Odczytaj("Forma płatności dla sprzedażowych faktur przelewowych", False).ToString.Trim

    End Sub
    ''' <summary>
    ''' Opens Form2 modally with this form as owner, after hiding Form2's lower status strip.
    ''' Control returns here only when Form2 closes.
    ''' </summary>
    Sub Konfiguracja_Call()
        Dim _Form_Konfiguracja = New Form2
        _Form_Konfiguracja.SS_Dolny.Visible = False
        _Form_Konfiguracja.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Lets the user pick a file, reads it as one string and parses it into the shared holders. It
    ''' then rebuilds both grids from those holders. Parse failures are reported inside the parser,
    ''' and file or grid failures are reported by this method's own catch.
    ''' </summary>
    Private Sub Wczytaj_PLIK()

        ' The import button is reset and disabled before anything else. Only a completed run of
        ' Grupa_RALMEBEX_Handel_SA enables it again, with the counts in its text, so a cancelled
        ' dialog or a failed parse leaves it disabled.
        Button_Zapisz.Text = "Rozpocznij import"
        Button_Zapisz.Enabled = False

        ' Without a byte-order mark the file is decoded as UTF-8 whatever its XML declaration
        ' says, because LoadXml later receives the already decoded text.
        Dim _encoding As Encoding = Encoding.UTF8

        Dim _filter As String = "Plik XML|*.xml"
        Dim _filename As String = "*.xml"

        OpenFileDialog1.Filter = _filter
        ' FileName is preset to the "*.xml" pattern, and it still holds that exact string after
        ' the dialog only when no file was chosen. The comparison below relies on this to detect a
        ' cancel, because ShowDialog's result is not checked.
        OpenFileDialog1.FileName = _filename
        OpenFileDialog1.ShowDialog()
        ' Repaints the areas the dialog covered before the long-running load starts.
        Refresh()

        If OpenFileDialog1.FileName <> _filename Then

            ' The progress window stays up through parsing and grid building. Every exit path
            ' below hides it again.
            JK_Progres_Pokaz_Center_Form(Me, JK_Progres)

            Dim dok As String = ""
            Try

                ' The whole file is read into memory and the parser receives text, not a stream.
                Dim xml_czytaj As New IO.StreamReader(OpenFileDialog1.FileName, _encoding)
                dok = xml_czytaj.ReadToEnd
                xml_czytaj.Close()
                ' The parser returns False only when a register names a contractor that has not
                ' been loaded yet. In that case the grids are not rebuilt. Errors the parser
                ' catches itself still return True, so the grid code below then runs on whatever
                ' was collected before the error.
                If Grupa_RALMEBEX_Handel_SA(dok) = False Then
                    JK_Progres_Ukryj(JK_Progres)
                    Exit Sub
                End If

                JK_Progres.Label.Text = "Wczytywanie danych..."
                Application.DoEvents()

                ' Each row carries the list index in an ID column, so a grid row can be traced
                ' back to its entry in JK_Kontrahenci.Kontrahenci.
                Dim DT_Kontrahenci As New DataTable
                DT_Kontrahenci.Columns.Add(New DataColumn With {.ColumnName = "DGV_Kontrahenci_Kod", .DataType = GetType(String)})
                DT_Kontrahenci.Columns.Add(New DataColumn With {.ColumnName = "DGV_Kontrahenci_Nazwa", .DataType = GetType(String)})
                DT_Kontrahenci.Columns.Add(New DataColumn With {.ColumnName = "DGV_Kontrahenci_ID", .DataType = GetType(Integer)})

                DT_Kontrahenci.AcceptChanges()

                ' The grid is hidden until the new table is bound, so it does not show stale rows
                ' while the table is being built.
                DGV_Kontrahenci.Visible = False

                ' When the file has no contractors section the list stays Nothing. The empty table
                ' is still bound, which clears the grid.
                If IsNothing(JK_Kontrahenci.Kontrahenci) = False Then
                    For _idx = 0 To JK_Kontrahenci.Kontrahenci.Count - 1
                        Dim _R As DataRow = DT_Kontrahenci.NewRow
                        ' The code cell holds the akronim and the first address's NIP separated by
                        ' a carriage return, so it displays on two lines. ADRESY(0) exists for
                        ' contractors built by Grupa_RALMEBEX_Handel_SA, because each one gets
                        ' exactly one DodajAdres call before it is added.
                        _R("DGV_Kontrahenci_Kod") = JK_Kontrahenci.Kontrahenci(_idx).AKRONIM & vbCr & JK_Kontrahenci.Kontrahenci(_idx).ADRESY(0).NIP
                        _R("DGV_Kontrahenci_Nazwa") = JK_Kontrahenci.Kontrahenci(_idx).ADRESY(0).NAZWA1
                        _R("DGV_Kontrahenci_ID") = _idx
                        DT_Kontrahenci.Rows.Add(_R)

                        ' Integer division equals real division only for multiples of 10. For _idx
                        ' 20 both sides give 2, so the label and DoEvents run; for _idx 25 the
                        ' sides are 2 and 2.5, so they are skipped.
                        If _idx \ 10 = _idx / 10 Then
                            JK_Progres.Label.Text = "Wczytywanie danych (" & _idx + 1 & " z " & JK_Kontrahenci.Kontrahenci.Count & ")..."
                            Application.DoEvents()
                        End If
                    Next
                End If
                DGV_Kontrahenci.DataSource = DT_Kontrahenci
                DGV_Kontrahenci.Visible = True
                My.Application.DoEvents()
                ' Binding has finished and the contractor grid is visible again before the
                ' documents table is built.
                oo()

                ' The documents grid is hidden and its layout suspended while its table is
                ' prepared. ResumeLayout below re-enables layout once the DataSource and column
                ' sizing are set.
                DGV_Dokumenty.Visible = False
                DGV_Dokumenty.SuspendLayout()

                Dim DT_Dokumenty As New DataTable
                DT_Dokumenty.Columns.Add(New DataColumn With {.ColumnName = "DGV_Dokumenty_Numer", .DataType = GetType(String)})
                DT_Dokumenty.Columns.Add(New DataColumn With {.ColumnName = "DGV_Dokumenty_Nazwa", .DataType = GetType(String)})
                ' Amounts are typed as Double so the grid sorts and formats them as numbers and
                ' not as text.
                DT_Dokumenty.Columns.Add(New DataColumn With {.ColumnName = "DGV_Dokumenty_KwotaNetto", .DataType = GetType(Double)})
                DT_Dokumenty.Columns.Add(New DataColumn With {.ColumnName = "DGV_Dokumenty_KwotaVAT", .DataType = GetType(Double)})
                DT_Dokumenty.Columns.Add(New DataColumn With {.ColumnName = "DGV_Dokumenty_ID", .DataType = GetType(Integer)})

                DT_Dokumenty.AcceptChanges()
                ' The grid must already contain a designer column with this name, or the lookup
                ' fails and the catch below reports it. Auto-sizing is off while the data is bound
                ' and is set back to Fill afterwards.
                DGV_Dokumenty.Columns("DGV_Dokumenty_Nazwa").AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet

                If IsNothing(JK_Rejestry.RejestryVAT) = False Then

                    For _idx = 0 To JK_Rejestry.RejestryVAT.Count - 1
                        Dim _R As DataRow = DT_Dokumenty.NewRow
                        ' As in the contractor grid, the number and the NIP share one cell,
                        ' separated by a carriage return.
                        _R("DGV_Dokumenty_Numer") = JK_Rejestry.RejestryVAT(_idx).NUMER & vbCr & JK_Rejestry.RejestryVAT(_idx).NIP
                        ' The name comes from the contractor found by the document's normalised
                        ' NIP. When that lookup yields no address array, the contractor is looked
                        ' up by its PODMIOT akronim instead, and the first address of that result
                        ' is used. Appending "" turns a missing NIP or PODMIOT into an empty
                        ' string before the lookup.
                        If IsNothing(JK_Kontrahenci.OddajKontrahenta_NIP(JK_Rejestry.RejestryVAT(_idx).NIP & "").ADRESY) = False Then
                            _R("DGV_Dokumenty_Nazwa") = JK_Kontrahenci.OddajKontrahenta_NIP(JK_Rejestry.RejestryVAT(_idx).NIP & "").ADRESY(0).NAZWA1
                        Else
                            _R("DGV_Dokumenty_Nazwa") = JK_Kontrahenci.OddajKontrahenta_AKRONIM(JK_Rejestry.RejestryVAT(_idx).PODMIOT & "").ADRESY(0).NAZWA1
                        End If
                        ' Both sums were fixed at the end of each register's parse, where a
                        ' non-zero SYS sum wins and the per-position total is the fallback.
                        _R("DGV_Dokumenty_KwotaNetto") = JK_Rejestry.RejestryVAT(_idx).SumaNettoSYS
                        _R("DGV_Dokumenty_KwotaVAT") = JK_Rejestry.RejestryVAT(_idx).SumaVATSYS
                        _R("DGV_Dokumenty_ID") = _idx
                        DT_Dokumenty.Rows.Add(_R)

                        ' Same multiple test, every 50 rows this time. For a list of 120 documents
                        ' the label updates at _idx 0, 50 and 100, showing "(1 z 120)", "(51 z
                        ' 120)" and "(101 z 120)".
                        If _idx \ 50 = _idx / 50 Then
                            JK_Progres.Label.Text = "Wczytywanie danych (" & _idx + 1 & " z " & JK_Rejestry.RejestryVAT.Count & ")..."
                            Application.DoEvents()
                        End If
                    Next
                End If
                DGV_Dokumenty.DataSource = DT_Dokumenty
                ' Fill is applied only after binding, so the name column takes the remaining width
                ' once the real columns exist.
                DGV_Dokumenty.Columns("DGV_Dokumenty_Nazwa").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                DGV_Dokumenty.ResumeLayout()
                DGV_Dokumenty.Visible = True
                My.Application.DoEvents()
                oo()
            Catch ex As Exception
                ' Catches failures from reading the file and from building either grid. The text
                ' is reset, but the enabled state is left as the parser set it: if parsing had
                ' completed, the button stays enabled.
                JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Blad, _Ikona.Informacja, "Błąd odczytu pliku XML", ex.Message)
                Button_Zapisz.Text = "Rozpocznij import"
            End Try
            JK_Progres_Ukryj(JK_Progres)
            ' Clears the default first-row selection so that no contractor appears chosen after a
            ' load.
            DGV_Kontrahenci.ClearSelection()
        End If
    End Sub
    Private Sub Button_Wczytaj_Click(sender As Object, e As EventArgs) Handles Button_Wczytaj.Click
        Wczytaj_PLIK()
    End Sub

    Private Sub Button_Zapisz_Click(sender As Object, e As EventArgs) Handles Button_Zapisz.Click
        ' The button stays disabled after a click. Only the next completed file load enables it
        ' again, so a second click cannot export the same data twice.
        Button_Zapisz.Enabled = False

        ' Any open session is closed before a new login, and closed again after the export
        ' finishes.
        Call Wylogowanie(Nothing, False)

        ' Statuses from an earlier run are cleared so the status window shows only this export's
        ' messages.
        Form_Status_Kasuj_Poprzedne_Statusy()

        Dim JK_Typy_KB As String = "KB;KP"

        ' A fresh CDNBase.Application object is created for each export. It is passed to the login
        ' helper together with the register type list and JK_OPT_Login.
        Dim JK_CDN_OPT_Application = New CDNBase.Application

        Dim _Login_OK As Boolean = JK_Module_Optima.JK_CDN_Logowanie_OPT(JK_Typy_KB,
                                                                         Nothing,
                                                                         JK_CDN_OPT_Application,
                                                                         JK_OPT_Login)
        ' Contractors are written before the VAT registers, and both are taken from the shared
        ' holders filled by Grupa_RALMEBEX_Handel_SA. A failed login ends the handler with nothing
        ' written and the button still disabled.
        If _Login_OK = True Then
            Call JK_RALMEBEX2OPT.Module_OPT1.Dodaj_Kontrahentow()

            ' The document id starts at 0 and is handed to Dodaj_Vat_Sprzedaz.
            Dim JK_ID_DOK As Integer = 0
            Call JK_RALMEBEX2OPT.Module_OPT1.Dodaj_Vat_Sprzedaz(JK_ID_DOK)

            Call Wylogowanie(Nothing, False)

        End If

    End Sub
    ''' <summary>
    ''' Parses the XML text section by section into JK_Kontrahenci and JK_Rejestry. The KONTRAHENCI
    ''' section must come before any register that looks contractors up by akronim, because lookups
    ''' run while the registers are read. The result is False only on a missing contractor.
    ''' Malformed XML and decoding errors are reported here but still return True.
    ''' </summary>
    Public Function Grupa_RALMEBEX_Handel_SA(dok As String) As Boolean

        ' The return value defaults to True. The three missing-contractor branches are the only
        ' places that set it to False.
        Grupa_RALMEBEX_Handel_SA = True

        ' The shared holders are reset before parsing so contractors and registers from an earlier
        ' file are not mixed with the new one, even when this parse stops early.
        JK_Dokument = Nothing
        JK_Kontrahenci = Nothing
        JK_Rejestry = Nothing

        ' One counter is shared by every nested loop. Each loop step adds 1, and at 100 the
        ' counter triggers DoEvents and resets to 0. A file of 250 counted nodes therefore yields
        ' twice, at steps 100 and 200.
        Dim _Licznik As Integer = 0

        Try

            Dim _XMLDOC As New XmlDataDocument
            ' With no resolver, LoadXml does not fetch external DTDs or entities that the file
            ' refers to.
            _XMLDOC.XmlResolver = Nothing
            ' Text that is not well-formed XML throws here, and the outer catch reports it as
            ' "Błąd struktury XML".
            _XMLDOC.LoadXml(dok)

            Try

                ' Walks the document's top-level nodes. Only element nodes (the root) are opened,
                ' so a declaration or a comment before the root is skipped.
                For Each _WEZEL1 In _XMLDOC

                    If TypeOf _WEZEL1 Is XmlElement Then

                        ' Every child of the root, and every child in the nested loops below, is
                        ' cast to XmlElement. A comment or text node among those children throws
                        ' InvalidCastException, which ends the parse in the inner catch.
                        For Each _WEZEL As XmlElement In _WEZEL1

                            ' Section names are compared after ToUpper on both sides, so
                            ' "Kontrahenci" and "KONTRAHENCI" match alike. Unknown sections fall
                            ' through to Case Else and are skipped.
                            Select Case _WEZEL.Name.ToUpper

                                Case "KONTRAHENCI".ToUpper
                                    'kontrahenci
                                    JK_Progres.Label.Text = "Wczytywanie kontrahentów..."
                                    Application.DoEvents()

                                    For Each _WEZEL_KONTRAHENT As XmlElement In _WEZEL

                                        If _WEZEL_KONTRAHENT.Name.ToUpper = "KONTRAHENT".ToUpper Then

                                            ' Each contractor gets one _ADRES object. Name, NIP
                                            ' and address children, whether directly under
                                            ' KONTRAHENT or nested in ADRESY/ADRES, all write into
                                            ' that single address, so an element later in the file
                                            ' overwrites an earlier one.
                                            Dim _RV As New _KONTRAHENT
                                            Dim _ADRES As New _ADRES

                                            For Each _WEZEL_KONTRAHENT1 As XmlElement In _WEZEL_KONTRAHENT

                                                Select Case _WEZEL_KONTRAHENT1.Name.ToUpper
                                                    ' CSK and AKRONIM both set the akronim; whichever
                                                    ' comes later in the contractor wins.
                                                    Case "CSK".ToUpper, "AKRONIM".ToUpper
                                                        _RV.AKRONIM = _WEZEL_KONTRAHENT1.InnerText & ""
                                                    Case "NAZWA_PELNA_1".ToUpper
                                                        ' Mid keeps at most the first 50 characters: a
                                                        ' 60-character name is cut to 50, and a shorter one
                                                        ' is unchanged. NAZWA2 is cut the same way at 100
                                                        ' characters.
                                                        _ADRES.NAZWA1 = Mid(_WEZEL_KONTRAHENT1.InnerText.Trim & "", 1, 50)
                                                    Case "NAZWA_PELNA_2".ToUpper
                                                        _ADRES.NAZWA2 = Mid(_WEZEL_KONTRAHENT1.InnerText.Trim & "", 1, 100)
                                                    Case "NIP".ToUpper
                                                        ' Hyphens and spaces are stripped so NIPs compare in
                                                        ' one form: "123-456-78 90" becomes "1234567890".
                                                        ' Register NIPs are normalised the same way, which
                                                        ' lets the documents grid find contractors by NIP.
                                                        _ADRES.NIP = (_WEZEL_KONTRAHENT1.InnerText.Trim & "").Trim.Replace("-", "").Replace(" ", "")

                                                        If _ADRES.NIP = "0000000000" Then
                                                            oo()
                                                        End If

                                                    Case "REGON".ToUpper
                                                        _ADRES.REGON = _WEZEL_KONTRAHENT1.InnerText.Trim & ""
                                                    Case "PESEL".ToUpper
                                                        _ADRES.PESEL = _WEZEL_KONTRAHENT1.InnerText.Trim & ""
                                                    Case "DETALISTA".ToUpper, "FINALNY".ToUpper
                                                        ' Only an exact "T" maps to "Tak". Any other text,
                                                        ' including "t" or an empty value, gives "Nie".
                                                        ' DETALISTA and FINALNY share the field, so the
                                                        ' later element wins.
                                                        _RV.FINALNY = IIf(_WEZEL_KONTRAHENT1.InnerText.Trim & "" = "T", "Tak", "Nie")
                                                    Case "KONTRAHENT_PL".ToUpper
                                                        ' KONTRAHENT_PL and EKSPORT both write EKSPORT. "T"
                                                        ' becomes "krajowy" and any other value becomes an
                                                        ' empty string, and whichever element comes later in
                                                        ' the contractor wins.
                                                        _RV.EKSPORT = IIf(_WEZEL_KONTRAHENT1.InnerText.Trim & "" = "T", "krajowy", "")
                                                    Case "EKSPORT".ToUpper
                                                        _RV.EKSPORT = _WEZEL_KONTRAHENT1.InnerText.Trim & ""
                                                    Case "PLATNIK_VAT".ToUpper
                                                        _RV.PLATNIK_VAT = _WEZEL_KONTRAHENT1.InnerText.Trim & ""

                                                    Case "ADRESY".ToUpper
                                                        For Each _WEZEL_KONTRAHENT_ADRES As XmlElement In _WEZEL_KONTRAHENT1

                                                            ' Only ADRES elements inside ADRESY are read.
                                                            ' Several of them merge into the same single address
                                                            ' object, with later values taking precedence.
                                                            If _WEZEL_KONTRAHENT_ADRES.Name.ToUpper = "ADRES".ToUpper Then
                                                                'nazwa-adres
                                                                For Each _WEZEL_ADRES As XmlElement In _WEZEL_KONTRAHENT_ADRES
                                                                    Select Case _WEZEL_ADRES.Name.ToUpper
                                                                        Case "KOD_POCZTOWY".ToUpper
                                                                            _ADRES.KOD_POCZTOWY = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "MIASTO".ToUpper
                                                                            _ADRES.MIASTO = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "NR_DOMU".ToUpper
                                                                            _ADRES.NR_DOMU = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "NR_LOKALU".ToUpper
                                                                            _ADRES.NR_LOKALU = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "ULICA".ToUpper
                                                                            _ADRES.ULICA = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "ADRES_1".ToUpper
                                                                            _ADRES.DODATKOWE = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "ADRES_2".ToUpper
                                                                            _ADRES.DODATKOWE = (_ADRES.DODATKOWE & " ").Trim & _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "NAZWA1".ToUpper
                                                                            _ADRES.NAZWA1 = Mid(_WEZEL_ADRES.InnerText.Trim & "", 1, 50)
                                                                        Case "NAZWA2".ToUpper
                                                                            _ADRES.NAZWA2 = Mid(_WEZEL_ADRES.InnerText.Trim & "", 1, 100)
                                                                        Case "NIP".ToUpper
                                                                            _ADRES.NIP = (_WEZEL_ADRES.InnerText.Trim & "").Trim.Replace("-", "").Replace(" ", "")
                                                                        Case "DODATKOWE".ToUpper
                                                                            _ADRES.DODATKOWE = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case "REGON".ToUpper
                                                                            _ADRES.REGON = _WEZEL_ADRES.InnerText.Trim & ""
                                                                        Case Else
                                                                            oo()
                                                                    End Select
                                                                Next
                                                            End If
                                                        Next
                                                    Case Else
                                                        oo()
                                                End Select

                                            Next
                                            ' The address is attached only after every child has
                                            ' been read, so ADRESY(0) holds the final merged
                                            ' values.
                                            _RV.DodajAdres(_ADRES)

                                            ' The normalised NIP and the akronim are passed as
                                            ' keys. Appending "" turns a missing value into an
                                            ' empty string.
                                            JK_Kontrahenci.DodajKontrahentaJakGoNieMa(_RV, _RV.ADRESY(0).NIP & "", _RV.AKRONIM & "")

                                        End If

                                    Next


                                ' Receipt registers are read only from REJESTR children of this
                                ' section. Each one becomes a sales register flagged as a receipt
                                ' register.
                                Case "REJESTRY_PAR".ToUpper
                                    'Paragony
                                    JK_Progres.Label.Text = "Wczytywanie paragonów..."
                                    Application.DoEvents()

                                    For Each _WEZEL_REJESTR As XmlElement In _WEZEL

                                        If _WEZEL_REJESTR.Name.ToUpper = "REJESTR".ToUpper Then

                                            Dim _RV As New _RejestrVAT
                                            ' These flags are set before any child is read, so
                                            ' every receipt register is a sales register with the
                                            ' receipt flag on.
                                            _RV.Czy_Sprzedaz = True
                                            _RV.Czy_Sprzedaz_Paragony = True

                                            For Each _WEZEL_REJESTR1 As XmlElement In _WEZEL_REJESTR

                                                ' Children whose trimmed text is empty are skipped
                                                ' entirely, so an empty CSK does not trigger the
                                                ' contractor check. Only this section applies that
                                                ' filter.
                                                If _WEZEL_REJESTR1.InnerText.Trim & "" <> "" Then
                                                    Select Case _WEZEL_REJESTR1.Name.ToUpper
                                                        Case "PARAGONY".ToUpper
                                                            ' Builds a text summary with one line per PARAGON. A
                                                            ' receipt holding transaction 7 and two dates
                                                            ' becomes "Par.:7;D.:<date>;D.VAT:<date>;" followed
                                                            ' by CRLF, with the fields in file order.
                                                            Dim _SS As String = ""
                                                            For Each _WEZEL_PARAGONY As XmlElement In _WEZEL_REJESTR1
                                                                If _WEZEL_PARAGONY.Name.ToUpper = "PARAGON" Then
                                                                    For Each _WEZEL_PARAGON As XmlElement In _WEZEL_PARAGONY
                                                                        Select Case _WEZEL_PARAGON.Name.ToUpper
                                                                            Case "TRANSAKCJA_PARAGONU".ToUpper
                                                                                _SS &= "Par.:" & _WEZEL_PARAGON.InnerText.Trim & ";"
                                                                            Case "DATA_WYSTAWIENIA_PAR"
                                                                                _SS &= "D.:" & _WEZEL_PARAGON.InnerText.Trim & ";"
                                                                            Case "DATA_VAT_PAR"
                                                                                _SS &= "D.VAT:" & _WEZEL_PARAGON.InnerText.Trim & ";"
                                                                        End Select
                                                                    Next
                                                                    _SS &= vbCrLf
                                                                End If
                                                            Next
                                                            ' OPIS holds the summary of the last PARAGONY
                                                            ' element seen; a second PARAGONY element replaces
                                                            ' the first one's text.
                                                            _RV.OPIS = _SS
                                                        Case "SYMBOL_REJESTRU".ToUpper
                                                            _RV.REJESTR = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "TRANSAKCJA".ToUpper
                                                            _RV.NUMER = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "KOREKTA".ToUpper
                                                            _RV.KOREKTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "CSK".ToUpper
                                                            _RV.PODMIOT = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                            ' The contractor is looked up by akronim as soon as
                                                            ' CSK is read, so it must already have been parsed
                                                            ' from KONTRAHENCI. The check relies on the lookup
                                                            ' returning an object whose AKRONIM is Nothing when
                                                            ' the akronim is unknown.
                                                            Dim _K2 As Object = JK_Kontrahenci.OddajKontrahenta_AKRONIM(_RV.PODMIOT)
                                                            If IsNothing(_K2.AKRONIM) Then
                                                                JK_Komunikat(_Tlo.Blad, _Ikona.Informacja, "", "|Brak kontrahenta: " & _RV.PODMIOT & "|TRANSAKCJA: " & _RV.NUMER & "||Może jest już założony inny kontrahent o takim samym numerze NIP w programie źródłowym.||Przerywam wczytywanie danych!")
                                                                ' Returns False at once. Registers parsed so far
                                                                ' stay in JK_Rejestry, and the caller skips the grid
                                                                ' rebuild.
                                                                Grupa_RALMEBEX_Handel_SA = False
                                                                Exit Function
                                                            End If
                                                            _RV.NAZWA1 = JK_Kontrahenci.OddajKontrahenta_AKRONIM(_RV.PODMIOT).ADRESY(0).NAZWA1
                                                        Case "NIP".ToUpper
                                                            ' NIP is kept both stripped of spaces and hyphens
                                                            ' and, in PODMIOT_NIP, as written in the file.
                                                            _RV.NIP = (_WEZEL_REJESTR1.InnerText.Trim & "").Replace(" ", "").Replace("-", "").Trim
                                                            _RV.PODMIOT_NIP = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "PESEL".ToUpper
                                                            _RV.PESEL = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "DATA_WYSTAWIENIA".ToUpper
                                                            ' CDate parses with the current culture. A date it
                                                            ' cannot read throws and ends the whole parse in the
                                                            ' inner catch.
                                                            _RV.DATA_WYSTAWIENIA = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                        Case "DATA_SPRZEDAZY".ToUpper
                                                            _RV.DATA_SPRZEDAZY = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                        Case "TERMIN_ZAPLATY".ToUpper
                                                            _RV.TERMIN = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                        Case "WALUTA".ToUpper
                                                            _RV.WALUTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                            ' An empty currency element falls back to PLN. When
                                                            ' no currency element exists, WALUTA keeps whatever
                                                            ' default the register type gives it.
                                                            _RV.WALUTA = IIf(_RV.WALUTA.Trim = "", "PLN", _RV.WALUTA)
                                                        Case "SYMBOL_WALUTY".ToUpper
                                                            _RV.WALUTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                            _RV.WALUTA = IIf(_RV.WALUTA.Trim = "", "PLN", _RV.WALUTA)
                                                        ' Exchange rates are stored as text exactly as
                                                        ' written, without the point-to-comma replacement
                                                        ' applied to amounts.
                                                        Case "KURS_KSIEG".ToUpper
                                                            _RV.KURS_WALUTY = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "KURS_VAT".ToUpper
                                                            _RV.KURS_WALUTY_2 = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        Case "FORMA_PLATNOSCI".ToUpper
                                                            ' Only this section upper-cases the payment form;
                                                            ' the sales and purchase sections keep the file's
                                                            ' case.
                                                            _RV.FORMA_PLATNOSCI = _WEZEL_REJESTR1.InnerText.Trim.ToUpper
                                                        Case "JPK_KSEF".ToUpper
                                                            ' Only the NR_KSEF child is kept. Other children are
                                                            ' ignored but still counted toward DoEvents.
                                                            For Each _WEZEL_KSEF As XmlElement In _WEZEL_REJESTR1
                                                                If _WEZEL_KSEF.Name.ToUpper = "NR_KSEF" Then _RV.NrKSeF = _WEZEL_KSEF.InnerText.Trim & ""
                                                                _Licznik += 1
                                                                If _Licznik >= 100 Then
                                                                    Application.DoEvents()
                                                                    _Licznik = 0
                                                                End If

                                                            Next

                                                        Case "POZYCJE".ToUpper
                                                            For Each _WEZEL_POZYCJE As XmlElement In _WEZEL_REJESTR1
                                                                If _WEZEL_POZYCJE.Name.ToUpper = "POZYCJA".ToUpper Then
                                                                    Dim _PV As New _PozycjaVAT
                                                                    For Each _WEZEL_POZYCJA As XmlElement In _WEZEL_POZYCJE
                                                                        ' Each position child has its own Try, so a value
                                                                        ' that fails to convert is dropped and the remaining
                                                                        ' children are still read.
                                                                        Try
                                                                            Select Case _WEZEL_POZYCJA.Name.ToUpper
                                                                                Case "SYMBOL_ST_VAT".ToUpper
                                                                                    ' The percent sign is removed ("23%" becomes "23"),
                                                                                    ' and every position with a rate element is marked
                                                                                    ' opodatkowana.
                                                                                    _PV.STAWKA_VAT = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace("%", "")
                                                                                    _PV.STATUS_VAT = "opodatkowana"
                                                                                Case "KWOTA_NETTO".ToUpper
                                                                                    ' A decimal point becomes a comma ("123.45" becomes
                                                                                    ' "123,45"). The same amount fills NETTO, NETTO_SYS
                                                                                    ' and NETTO_SYS2, because receipt positions carry
                                                                                    ' only one net value. VAT below is copied the same
                                                                                    ' way.
                                                                                    _PV.NETTO = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                                    _PV.NETTO_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                                    _PV.NETTO_SYS2 = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                                Case "KWOTA_VAT".ToUpper
                                                                                    _PV.VAT = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                                    _PV.VAT_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                                    _PV.VAT_SYS2 = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                                Case "CZY_VAT_ODWROCONY".ToUpper
                                                                                    _PV.CZY_VAT_ODWROCONY = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            End Select
                                                                        Catch ex As Exception
                                                                            oo()
                                                                        End Try
                                                                    Next
                                                                    Try
                                                                        ' A position that DodajPozycjeVAT rejects is
                                                                        ' dropped, and parsing continues with the next
                                                                        ' POZYCJA.
                                                                        _RV.DodajPozycjeVAT(_PV)
                                                                    Catch ex As Exception
                                                                        oo()
                                                                    End Try

                                                                End If
                                                                ' Counted once for each POZYCJE child, POZYCJA or
                                                                ' not.
                                                                _Licznik += 1
                                                                If _Licznik >= 100 Then
                                                                    Application.DoEvents()
                                                                    _Licznik = 0
                                                                End If
                                                            Next
                                                        Case "JPK".ToUpper
                                                            For Each _WEZEL_JPK As XmlElement In _WEZEL_REJESTR1
                                                                ' Each JPK child is passed on as an upper-cased name
                                                                ' with its trimmed text, so marker elements are
                                                                ' handed over without further interpretation.
                                                                _RV.Dodaj_Atrybuty_GTU(_WEZEL_JPK.Name.ToUpper, _WEZEL_JPK.InnerText.Trim & "")
                                                                _Licznik += 1
                                                                If _Licznik >= 100 Then
                                                                    Application.DoEvents()
                                                                    _Licznik = 0
                                                                End If
                                                            Next
                                                        Case Else
                                                            oo()
                                                    End Select
                                                End If
                                                _Licznik += 1
                                                If _Licznik >= 100 Then
                                                    Application.DoEvents()
                                                    _Licznik = 0
                                                End If
                                            Next
                                            If IsNothing(_RV) = False Then
                                                ' IIf evaluates both branches, so OddajSumeNetto_SYS
                                                ' and SumaNetto_Poz are both computed. With a SYS
                                                ' sum of 150 the register total is 150; with a SYS
                                                ' sum of 0 it falls back to the per-position total.
                                                ' VAT follows the same rule on the next line.
                                                _RV.SumaNettoSYS = IIf(_RV.OddajSumeNetto_SYS <> 0, _RV.OddajSumeNetto_SYS, _RV.SumaNetto_Poz)
                                                _RV.SumaVATSYS = IIf(_RV.OddajSumeVAT_SYS <> 0, _RV.OddajSumeVAT_SYS, _RV.SumaVAT_Poz)
                                                ' Receipt registers go through
                                                ' DodajRejestrVAT_BezDuplikatow_TRANSAKCJA_REJESTR_SumaNettoSYS,
                                                ' while sales and purchase registers use
                                                ' DodajRejestrVAT. Any difference in how repeated
                                                ' registers are handled lies in those two methods.
                                                JK_Rejestry.DodajRejestrVAT_BezDuplikatow_TRANSAKCJA_REJESTR_SumaNettoSYS(_RV)
                                            Else
                                                oo()
                                            End If

                                            oo()

                                        End If
                                        oo()

                                        ' Counted once for each child of the section, REJESTR or
                                        ' not.
                                        _Licznik += 1
                                        If _Licznik >= 100 Then
                                            Application.DoEvents()
                                            _Licznik = 0
                                        End If
                                    Next


                                ' Sales registers accept two layouts:
                                ' SYMBOL_REJESTRU/TRANSAKCJA/CSK or REJESTR/NUMER/PODMIOT tag
                                ' names, and REJESTR or REJESTR_SPRZEDAZY_VAT as the register
                                ' element.
                                Case "REJESTRY_SPRZEDAZY".ToUpper, "REJESTRY_SPRZEDAZY_VAT".ToUpper 'sprzedaż . VAT
                                    JK_Progres.Label.Text = "Wczytywanie rejestru sprzedaży..."
                                    Application.DoEvents()

                                    For Each _WEZEL_REJESTR As XmlElement In _WEZEL
                                        If _WEZEL_REJESTR.Name.ToUpper = "REJESTR".ToUpper Or _WEZEL_REJESTR.Name.ToUpper = "REJESTR_SPRZEDAZY_VAT" Then

                                            Dim _RV As New _RejestrVAT
                                            ' Every register from this section is marked as sales,
                                            ' with the receipt flag left unset.
                                            _RV.Czy_Sprzedaz = True

                                            For Each _WEZEL_REJESTR1 As XmlElement In _WEZEL_REJESTR
                                                oo()
                                                Select Case _WEZEL_REJESTR1.Name.ToUpper
                                                    ' Both tag spellings write the same field, so when a
                                                    ' file has both, the later one wins.
                                                    Case "SYMBOL_REJESTRU".ToUpper, "REJESTR".ToUpper
                                                        _RV.REJESTR = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "TRANSAKCJA".ToUpper, "NUMER".ToUpper
                                                        _RV.NUMER = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KOREKTA".ToUpper
                                                        _RV.KOREKTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "CSK".ToUpper, "PODMIOT".ToUpper
                                                        _RV.PODMIOT = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "NIP".ToUpper
                                                        ' NIP is normalised here, while PODMIOT_NIP is a
                                                        ' separate element that is kept as written.
                                                        _RV.NIP = (_WEZEL_REJESTR1.InnerText.Trim & "").Replace(" ", "").Replace("-", "").Trim
                                                    Case "PODMIOT_NIP".ToUpper
                                                        _RV.PODMIOT_NIP = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "PESEL".ToUpper
                                                        _RV.PESEL = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "DATA_WYSTAWIENIA".ToUpper
                                                        _RV.DATA_WYSTAWIENIA = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    Case "DATA_SPRZEDAZY".ToUpper
                                                        _RV.DATA_SPRZEDAZY = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    Case "TERMIN_ZAPLATY".ToUpper, "TERMIN".ToUpper
                                                        _RV.TERMIN = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    ' An empty NAZWA1 is filled from the contractor
                                                    ' found by the PODMIOT already read. CSK or PODMIOT
                                                    ' must therefore come before NAZWA1 in the register.
                                                    ' A register with no NAZWA1 element gets no lookup
                                                    ' and no check.
                                                    Case "NAZWA1".ToUpper
                                                        _RV.NAZWA1 = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        If _RV.NAZWA1.Trim = "" Then
                                                            Dim _K2 As Object = JK_Kontrahenci.OddajKontrahenta_AKRONIM(_RV.PODMIOT)
                                                            If IsNothing(_K2.AKRONIM) Then
                                                                JK_Komunikat(_Tlo.Blad, _Ikona.Informacja, "", "|Brak kontrahenta: " & _RV.PODMIOT & "|TRANSAKCJA: " & _RV.NUMER & "||Może jest już założony inny kontrahent o takim samym numerze NIP w programie źródłowym.||Przerywam wczytywanie danych!")
                                                                Grupa_RALMEBEX_Handel_SA = False
                                                                Exit Function
                                                            End If
                                                            _RV.NAZWA1 = JK_Kontrahenci.OddajKontrahenta_AKRONIM(_RV.PODMIOT).ADRESY(0).NAZWA1
                                                        End If
                                                    Case "MIASTO".ToUpper
                                                        _RV.MIASTO = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KOD_POCZTOWY".ToUpper
                                                        _RV.KOD_POCZTOWY = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "DODATKOWE".ToUpper
                                                        _RV.DODATKOWE = _WEZEL_REJESTR1.InnerText.Trim & ""


                                                    ' Payer fields are stored as plain text; only sales
                                                    ' and purchase registers read them.
                                                    Case "PLATNIK".ToUpper
                                                        _RV.PLATNIK = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "PLATNIK_ID".ToUpper
                                                        _RV.PLATNIK_ID = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "PLATNIK_NIP".ToUpper
                                                        _RV.PLATNIK_NIP = _WEZEL_REJESTR1.InnerText.Trim & ""


                                                    Case "WALUTA".ToUpper
                                                        _RV.WALUTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        _RV.WALUTA = IIf(_RV.WALUTA.Trim = "", "PLN", _RV.WALUTA)
                                                    Case "SYMBOL_WALUTY".ToUpper
                                                        _RV.WALUTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        _RV.WALUTA = IIf(_RV.WALUTA.Trim = "", "PLN", _RV.WALUTA)
                                                    Case "KURS_KSIEG".ToUpper
                                                        _RV.KURS_WALUTY = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KURS_VAT".ToUpper
                                                        _RV.KURS_WALUTY_2 = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "FORMA_PLATNOSCI".ToUpper
                                                        ' The payment form keeps the file's case here,
                                                        ' unlike the receipt section.
                                                        _RV.FORMA_PLATNOSCI = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "EKSPORT".ToUpper
                                                        _RV.EKSPORT = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "ROLNIK".ToUpper
                                                        _RV.ROLNIK = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "OPIS".ToUpper
                                                        _RV.OPIS = _WEZEL_REJESTR1.InnerText.Trim & ""

                                                    Case "JPK_KSEF".ToUpper
                                                        ' As with receipts, only NR_KSEF is kept from
                                                        ' JPK_KSEF.
                                                        For Each _WEZEL_KSEF As XmlElement In _WEZEL_REJESTR1
                                                            If _WEZEL_KSEF.Name.ToUpper = "NR_KSEF" Then _RV.NrKSeF = _WEZEL_KSEF.InnerText.Trim & ""
                                                            _Licznik += 1
                                                            If _Licznik >= 100 Then
                                                                Application.DoEvents()
                                                                _Licznik = 0
                                                            End If


                                                        Next

                                                    Case "POZYCJE".ToUpper
                                                        For Each _WEZEL_POZYCJE As XmlElement In _WEZEL_REJESTR1
                                                            If _WEZEL_POZYCJE.Name.ToUpper = "POZYCJA".ToUpper Then
                                                                Dim _PV As New _PozycjaVAT
                                                                For Each _WEZEL_POZYCJA As XmlElement In _WEZEL_POZYCJE
                                                                    Try
                                                                        Select Case _WEZEL_POZYCJA.Name.ToUpper
                                                                            ' STAWKA_VAT and SYMBOL_ST_VAT both set the rate
                                                                            ' with the percent sign removed. A STATUS_VAT
                                                                            ' element sets opodatkowana whatever its text says.
                                                                            Case "SYMBOL_ST_VAT".ToUpper, "STAWKA_VAT".ToUpper
                                                                                _PV.STAWKA_VAT = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace("%", "")
                                                                            Case "STATUS_VAT".ToUpper
                                                                                _PV.STATUS_VAT = "opodatkowana"
                                                                            Case "KWOTA_NETTO".ToUpper, "NETTO".ToUpper
                                                                                ' Unlike receipts, the net, SYS and SYS2 amounts
                                                                                ' come from separate elements. A position without a
                                                                                ' SYS element leaves that field unset, which is what
                                                                                ' the SYS-or-positions fallback after the register
                                                                                ' loop covers.
                                                                                _PV.NETTO = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case "KWOTA_NETTO_SYS".ToUpper
                                                                                _PV.NETTO_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case "KWOTA_NETTO_SYS2".ToUpper
                                                                                _PV.NETTO_SYS2 = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case "KWOTA_VAT".ToUpper, "VAT".ToUpper
                                                                                _PV.VAT = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case "VAT_SYS".ToUpper
                                                                                _PV.VAT_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case "VAT_SYS2".ToUpper
                                                                                _PV.VAT_SYS2 = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            ' NETTO_SYS and KWOTA_NETTO_SYS both set the same
                                                                            ' field, so the later one wins.
                                                                            Case "NETTO_SYS".ToUpper
                                                                                _PV.NETTO_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case "CZY_VAT_ODWROCONY".ToUpper
                                                                                _PV.CZY_VAT_ODWROCONY = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            Case Else
                                                                                oo()
                                                                        End Select
                                                                    Catch ex As Exception
                                                                        oo()
                                                                    End Try
                                                                Next
                                                                Try
                                                                    ' A rejected position is skipped here too, and
                                                                    ' parsing goes on.
                                                                    _RV.DodajPozycjeVAT(_PV)
                                                                Catch ex As Exception
                                                                    oo()
                                                                End Try
                                                            End If
                                                            _Licznik += 1
                                                            If _Licznik >= 100 Then
                                                                Application.DoEvents()
                                                                _Licznik = 0
                                                            End If
                                                        Next
                                                    Case "JPK".ToUpper
                                                        For Each _WEZEL_JPK As XmlElement In _WEZEL_REJESTR1
                                                            _RV.Dodaj_Atrybuty_GTU(_WEZEL_JPK.Name.ToUpper, _WEZEL_JPK.InnerText.Trim & "")
                                                            _Licznik += 1
                                                            If _Licznik >= 100 Then
                                                                Application.DoEvents()
                                                                _Licznik = 0
                                                            End If
                                                        Next
                                                    Case Else
                                                        oo()
                                                End Select
                                                _Licznik += 1
                                                If _Licznik >= 100 Then
                                                    Application.DoEvents()
                                                    _Licznik = 0
                                                End If

                                            Next
                                            If IsNothing(_RV) = False Then
                                                ' Same rule as for receipts: a non-zero SYS sum is
                                                ' used, otherwise the total computed from the
                                                ' positions.
                                                _RV.SumaNettoSYS = IIf(_RV.OddajSumeNetto_SYS <> 0, _RV.OddajSumeNetto_SYS, _RV.SumaNetto_Poz)
                                                _RV.SumaVATSYS = IIf(_RV.OddajSumeVAT_SYS <> 0, _RV.OddajSumeVAT_SYS, _RV.SumaVAT_Poz)
                                                JK_Rejestry.DodajRejestrVAT(_RV)
                                            Else
                                                oo()
                                            End If

                                            oo()
                                        End If

                                        oo()

                                        _Licznik += 1
                                        If _Licznik >= 100 Then
                                            Application.DoEvents()
                                            _Licznik = 0
                                        End If
                                    Next


                                ' Purchase registers use REJESTR or REJESTR_ZAKUPU_VAT elements.
                                ' Each one becomes a register marked as not sales.
                                Case "REJESTRY_ZAKUPU".ToUpper, "REJESTRY_ZAKUPU_VAT".ToUpper
                                    'Faktury od dostawców/Rejestr zakupów VAT
                                    JK_Progres.Label.Text = "Wczytywanie rejestru zakupu..."
                                    Application.DoEvents()

                                    For Each _WEZEL_REJESTR As XmlElement In _WEZEL

                                        If _WEZEL_REJESTR.Name.ToUpper = "REJESTR".ToUpper Or _WEZEL_REJESTR.Name.ToUpper = "REJESTR_ZAKUPU_VAT".ToUpper Then

                                            Dim _RV As New _RejestrVAT
                                            _RV.Czy_Sprzedaz = False

                                            For Each _WEZEL_REJESTR1 As XmlElement In _WEZEL_REJESTR

                                                Select Case _WEZEL_REJESTR1.Name.ToUpper
                                                    Case "SYMBOL_REJESTRU".ToUpper
                                                        _RV.REJESTR = _WEZEL_REJESTR1.InnerText.Trim & ""

                                                    Case "TRANSAKCJA".ToUpper, "NUMER".ToUpper
                                                        _RV.NUMER = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KOREKTA".ToUpper
                                                        _RV.KOREKTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KOREKTA_NUMER".ToUpper
                                                        ' Only purchase registers read the number of the
                                                        ' corrected document.
                                                        _RV.KOREKTA_NUMER = _WEZEL_REJESTR1.InnerText.Trim & ""

                                                    Case "CSK".ToUpper, "PODMIOT".ToUpper
                                                        _RV.PODMIOT = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "PLATNIK".ToUpper
                                                        _RV.PLATNIK = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "PLATNIK_NIP".ToUpper
                                                        _RV.PLATNIK_NIP = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    ' Same order rule as for sales: an empty NAZWA1
                                                    ' looks up the PODMIOT read so far, and a missing
                                                    ' contractor stops the whole parse with False.
                                                    Case "NAZWA1".ToUpper
                                                        _RV.NAZWA1 = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        If _RV.NAZWA1.Trim = "" Then
                                                            Dim _K2 As Object = JK_Kontrahenci.OddajKontrahenta_AKRONIM(_RV.PODMIOT)
                                                            If IsNothing(_K2.AKRONIM) Then
                                                                JK_Komunikat(_Tlo.Blad, _Ikona.Informacja, "", "|Brak kontrahenta: " & _RV.PODMIOT & "|TRANSAKCJA: " & _RV.NUMER & "||Może jest już założony inny kontrahent o takim samym numerze NIP w programie źródłowym.||Przerywam wczytywanie danych!")
                                                                Grupa_RALMEBEX_Handel_SA = False
                                                                Exit Function
                                                            End If
                                                            _RV.NAZWA1 = JK_Kontrahenci.OddajKontrahenta_AKRONIM(_RV.PODMIOT).ADRESY(0).NAZWA1
                                                        End If
                                                    Case "MIASTO".ToUpper
                                                        _RV.MIASTO = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KOD_POCZTOWY".ToUpper
                                                        _RV.KOD_POCZTOWY = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "DODATKOWE".ToUpper
                                                        _RV.DODATKOWE = _WEZEL_REJESTR1.InnerText.Trim & ""


                                                    Case "NIP".ToUpper
                                                        _RV.NIP = (_WEZEL_REJESTR1.InnerText.Trim & "").Replace(" ", "").Replace("-", "").Trim
                                                    Case "PODMIOT_NIP".ToUpper
                                                        _RV.PODMIOT_NIP = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "PESEL".ToUpper
                                                        _RV.PESEL = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "DATA_WYSTAWIENIA".ToUpper
                                                        _RV.DATA_WYSTAWIENIA = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    Case "DATA_SPRZEDAZY_ZEW".ToUpper
                                                        ' DATA_SPRZEDAZY_ZEW and DATA_ZAKUPU both fill
                                                        ' DATA_SPRZEDAZY, so the later element wins.
                                                        ' DATA_WPLYWU is a separate field.
                                                        _RV.DATA_SPRZEDAZY = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    Case "DATA_WPLYWU".ToUpper
                                                        _RV.DATA_WPLYWU = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    Case "DATA_ZAKUPU".ToUpper
                                                        _RV.DATA_SPRZEDAZY = CDate(_WEZEL_REJESTR1.InnerText.Trim)
                                                    Case "TERMIN_ZAPLATY".ToUpper, "TERMIN".ToUpper
                                                        _RV.TERMIN = CDate(_WEZEL_REJESTR1.InnerText.Trim)

                                                    Case "WALUTA".ToUpper
                                                        _RV.WALUTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        _RV.WALUTA = IIf(_RV.WALUTA.Trim = "", "PLN", _RV.WALUTA)
                                                    Case "SYMBOL_WALUTY".ToUpper
                                                        _RV.WALUTA = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                        _RV.WALUTA = IIf(_RV.WALUTA.Trim = "", "PLN", _RV.WALUTA)
                                                    Case "KURS_KSIEG".ToUpper
                                                        _RV.KURS_WALUTY = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "KURS_VAT".ToUpper
                                                        _RV.KURS_WALUTY_2 = _WEZEL_REJESTR1.InnerText.Trim & ""

                                                    Case "EKSPORT".ToUpper
                                                        _RV.EKSPORT = _WEZEL_REJESTR1.InnerText.Trim & ""

                                                    Case "FORMA_PLATNOSCI".ToUpper
                                                        _RV.FORMA_PLATNOSCI = _WEZEL_REJESTR1.InnerText.Trim & ""


                                                    ' A REJESTR child and a SYMBOL_REJESTRU child both
                                                    ' set the register symbol, and the later one wins.
                                                    Case "REJESTR".ToUpper
                                                        _RV.REJESTR = _WEZEL_REJESTR1.InnerText.Trim & ""
                                                    Case "JPK_KSEF".ToUpper
                                                        For Each _WEZEL_KSEF As XmlElement In _WEZEL_REJESTR1
                                                            If _WEZEL_KSEF.Name.ToUpper = "NR_KSEF" Then _RV.NrKSeF = _WEZEL_KSEF.InnerText.Trim & ""
                                                            _Licznik += 1
                                                            If _Licznik >= 100 Then
                                                                Application.DoEvents()
                                                                _Licznik = 0
                                                            End If
                                                        Next
                                                    Case "POZYCJE".ToUpper
                                                        For Each _WEZEL_POZYCJE As XmlElement In _WEZEL_REJESTR1
                                                            If _WEZEL_POZYCJE.Name.ToUpper = "POZYCJA".ToUpper Then
                                                                Dim _PV As New _PozycjaVAT
                                                                ' Purchase positions have no per-element Try. A
                                                                ' failing value here is not skipped and ends the
                                                                ' whole parse in the inner catch.
                                                                For Each _WEZEL_POZYCJA As XmlElement In _WEZEL_POZYCJE
                                                                    Select Case _WEZEL_POZYCJA.Name.ToUpper
                                                                        Case "SYMBOL_ST_VAT".ToUpper, "STAWKA_VAT".ToUpper
                                                                            ' Both "%" and "RR" are removed from the rate, so
                                                                            ' "RR7%" becomes "7".
                                                                            _PV.STAWKA_VAT = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace("%", "").Replace("RR", "")
                                                                        Case "STATUS_VAT".ToUpper
                                                                            ' STATUS_VAT keeps the file's text here, whereas the
                                                                            ' sales section always writes opodatkowana.
                                                                            _PV.STATUS_VAT = _WEZEL_POZYCJA.InnerText.Trim & ""
                                                                        Case "KWOTA_NETTO".ToUpper, "NETTO".ToUpper
                                                                            _PV.NETTO = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                        Case "NETTO_SYS".ToUpper
                                                                            ' A NETTO_SYS element also fills NETTO_SYS2, and
                                                                            ' VAT_SYS also fills VAT_SYS2, because purchase
                                                                            ' files carry only one system amount.
                                                                            _PV.NETTO_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            _PV.NETTO_SYS2 = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                        Case "KWOTA_VAT".ToUpper, "VAT".ToUpper
                                                                            _PV.VAT = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                        Case "VAT_SYS".ToUpper
                                                                            _PV.VAT_SYS = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                            _PV.VAT_SYS2 = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                        Case "CZY_VAT_ODWROCONY".ToUpper
                                                                            _PV.CZY_VAT_ODWROCONY = (_WEZEL_POZYCJA.InnerText.Trim & "").Replace(".", ",")
                                                                        Case Else
                                                                            oo()
                                                                    End Select

                                                                Next
                                                                _RV.DodajPozycjeVAT(_PV)
                                                            End If
                                                        Next
                                                    Case "JPK".ToUpper
                                                        For Each _WEZEL_JPK As XmlElement In _WEZEL_REJESTR1
                                                            _RV.Dodaj_Atrybuty_GTU(_WEZEL_JPK.Name.ToUpper, _WEZEL_JPK.InnerText.Trim & "")
                                                            _Licznik += 1
                                                            If _Licznik >= 100 Then
                                                                Application.DoEvents()
                                                                _Licznik = 0
                                                            End If
                                                        Next
                                                    Case Else
                                                        oo()
                                                End Select
                                                _Licznik += 1
                                                If _Licznik >= 100 Then
                                                    Application.DoEvents()
                                                    _Licznik = 0
                                                End If
                                            Next
                                            If IsNothing(_RV) = False Then
                                                ' The fallback rule is the same as in the other two
                                                ' sections, applied before the register is added.
                                                _RV.SumaNettoSYS = IIf(_RV.OddajSumeNetto_SYS <> 0, _RV.OddajSumeNetto_SYS, _RV.SumaNetto_Poz)
                                                _RV.SumaVATSYS = IIf(_RV.OddajSumeVAT_SYS <> 0, _RV.OddajSumeVAT_SYS, _RV.SumaVAT_Poz)
                                                JK_Rejestry.DodajRejestrVAT(_RV)
                                            Else
                                                oo()
                                            End If
                                        Else
                                            oo()
                                        End If

                                        oo()

                                        _Licznik += 1
                                        If _Licznik >= 100 Then
                                            Application.DoEvents()
                                            _Licznik = 0
                                        End If
                                    Next
                                Case Else
                                    oo()
                            End Select
                            _Licznik += 1
                            If _Licznik >= 100 Then
                                Application.DoEvents()
                                _Licznik = 0
                            End If
                        Next
                    End If
                Next
                ' Builds the button caption from the holder counts, with 0 when a holder is
                ' Nothing. For 12 contractors and 30 registers it reads "Rozpocznij eksport," then
                ' "liczba kontrahentów: 12" and "liczba dokumentów: 30" on separate lines.
                Dim _KOMUNIKAT = "Rozpocznij eksport," & vbCrLf
                If IsNothing(JK_Kontrahenci.Kontrahenci) = False Then
                    _KOMUNIKAT &= "liczba kontrahentów: " & JK_Kontrahenci.Kontrahenci.Count & vbCrLf
                Else
                    _KOMUNIKAT &= "liczba kontrahentów: " & 0 & vbCrLf
                End If
                If IsNothing(JK_Rejestry.RejestryVAT) = False Then
                    _KOMUNIKAT &= "liczba dokumentów: " & JK_Rejestry.RejestryVAT.Count
                Else
                    _KOMUNIKAT &= "liczba dokumentów: " & 0
                End If

                Button_Zapisz.Text = _KOMUNIKAT
                Button_Zapisz.Refresh()
                ' This is the only place that enables the import button, so reaching it means
                ' every section was parsed without an exception or a missing contractor.
                Button_Zapisz.Enabled = True

            Catch ex As Exception
                JK_Progres_Ukryj(JK_Progres)
                JK_Komunikat(_Tlo.Blad, _Ikona.Informacja, "Błąd dekodowania danych pliku XML", ex.Message)
                Button_Zapisz.Text = "Rozpocznij import"
                JK_Dokument = Nothing
            End Try

        Catch ex As Exception
            ' Reached when LoadXml rejects the text. Nothing has been parsed, so the holders
            ' remain in their reset state and the button stays disabled.
            JK_Progres_Ukryj(JK_Progres)
            JK_Komunikat(_Tlo.Blad, _Ikona.Informacja, "Błąd struktury XML", ex.Message)
            Button_Zapisz.Text = "Rozpocznij import"
            JK_Dokument = Nothing
        End Try
    End Function
End Class
