<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits JK_Bibliotekax_4.Form_Pusta

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Button_Wczytaj = New System.Windows.Forms.Button()
        Me.Button_Zapisz = New System.Windows.Forms.Button()
        Me.DGV_Dokumenty = New System.Windows.Forms.DataGridView()
        Me.DGV_Dokumenty_Numer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dokumenty_Nazwa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dokumenty_KwotaNetto = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dokumenty_KwotaVAT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Dokumenty_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Kontrahenci = New System.Windows.Forms.DataGridView()
        Me.DGV_Kontrahenci_Kod = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Kontrahenci_Nazwa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGV_Kontrahenci_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.DGV_Dokumenty, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Kontrahenci, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_Form_Opcje
        '
        Me._Form_Opcje.Location = New System.Drawing.Point(132, 132)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "*.xls"
        Me.OpenFileDialog1.Filter = "Excel 2007|*.xlsx|Excel 97-2003|*.xls"
        '
        'Button_Wczytaj
        '
        Me.Button_Wczytaj.BackgroundImage = CType(resources.GetObject("Button_Wczytaj.BackgroundImage"), System.Drawing.Image)
        Me.Button_Wczytaj.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Wczytaj.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button_Wczytaj.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Button_Wczytaj.Image = CType(resources.GetObject("Button_Wczytaj.Image"), System.Drawing.Image)
        Me.Button_Wczytaj.Location = New System.Drawing.Point(0, 0)
        Me.Button_Wczytaj.Name = "Button_Wczytaj"
        Me.Button_Wczytaj.Size = New System.Drawing.Size(406, 60)
        Me.Button_Wczytaj.TabIndex = 79
        Me.Button_Wczytaj.Text = "Otwórz plik (Grupa RALMEBEX Handel S.A.)"
        Me.Button_Wczytaj.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Wczytaj.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Wczytaj.UseVisualStyleBackColor = True
        '
        'Button_Zapisz
        '
        Me.Button_Zapisz.BackgroundImage = CType(resources.GetObject("Button_Zapisz.BackgroundImage"), System.Drawing.Image)
        Me.Button_Zapisz.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button_Zapisz.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Button_Zapisz.Enabled = False
        Me.Button_Zapisz.FlatAppearance.BorderColor = System.Drawing.Color.Blue
        Me.Button_Zapisz.Image = CType(resources.GetObject("Button_Zapisz.Image"), System.Drawing.Image)
        Me.Button_Zapisz.Location = New System.Drawing.Point(0, 0)
        Me.Button_Zapisz.Name = "Button_Zapisz"
        Me.Button_Zapisz.Size = New System.Drawing.Size(407, 60)
        Me.Button_Zapisz.TabIndex = 78
        Me.Button_Zapisz.Text = "Rozpocznij eksport do Optimy"
        Me.Button_Zapisz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button_Zapisz.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.Button_Zapisz.UseVisualStyleBackColor = True
        '
        'DGV_Dokumenty
        '
        Me.DGV_Dokumenty.AllowUserToAddRows = False
        Me.DGV_Dokumenty.AllowUserToDeleteRows = False
        Me.DGV_Dokumenty.AllowUserToResizeColumns = False
        Me.DGV_Dokumenty.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightYellow
        Me.DGV_Dokumenty.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGV_Dokumenty.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGV_Dokumenty.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_Dokumenty.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_Dokumenty.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dokumenty.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGV_Dokumenty.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Dokumenty.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_Dokumenty_Numer, Me.DGV_Dokumenty_Nazwa, Me.DGV_Dokumenty_KwotaNetto, Me.DGV_Dokumenty_KwotaVAT, Me.DGV_Dokumenty_ID})
        Me.DGV_Dokumenty.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGV_Dokumenty.Location = New System.Drawing.Point(6, 36)
        Me.DGV_Dokumenty.MultiSelect = False
        Me.DGV_Dokumenty.Name = "DGV_Dokumenty"
        Me.DGV_Dokumenty.RowHeadersVisible = False
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black
        Me.DGV_Dokumenty.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGV_Dokumenty.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dokumenty.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dokumenty.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Dokumenty.Size = New System.Drawing.Size(397, 358)
        Me.DGV_Dokumenty.TabIndex = 91
        '
        'DGV_Dokumenty_Numer
        '
        Me.DGV_Dokumenty_Numer.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dokumenty_Numer.DataPropertyName = "DGV_Dokumenty_Numer"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dokumenty_Numer.DefaultCellStyle = DataGridViewCellStyle4
        Me.DGV_Dokumenty_Numer.HeaderText = "Numer/NIP"
        Me.DGV_Dokumenty_Numer.Name = "DGV_Dokumenty_Numer"
        Me.DGV_Dokumenty_Numer.Width = 84
        '
        'DGV_Dokumenty_Nazwa
        '
        Me.DGV_Dokumenty_Nazwa.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGV_Dokumenty_Nazwa.DataPropertyName = "DGV_Dokumenty_Nazwa"
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Dokumenty_Nazwa.DefaultCellStyle = DataGridViewCellStyle5
        Me.DGV_Dokumenty_Nazwa.HeaderText = "Kontrahent"
        Me.DGV_Dokumenty_Nazwa.Name = "DGV_Dokumenty_Nazwa"
        '
        'DGV_Dokumenty_KwotaNetto
        '
        Me.DGV_Dokumenty_KwotaNetto.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dokumenty_KwotaNetto.DataPropertyName = "DGV_Dokumenty_KwotaNetto"
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.Format = "N2"
        DataGridViewCellStyle6.NullValue = Nothing
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dokumenty_KwotaNetto.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGV_Dokumenty_KwotaNetto.HeaderText = "Netto"
        Me.DGV_Dokumenty_KwotaNetto.Name = "DGV_Dokumenty_KwotaNetto"
        Me.DGV_Dokumenty_KwotaNetto.Width = 56
        '
        'DGV_Dokumenty_KwotaVAT
        '
        Me.DGV_Dokumenty_KwotaVAT.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Dokumenty_KwotaVAT.DataPropertyName = "DGV_Dokumenty_KwotaVAT"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle7.Format = "N2"
        DataGridViewCellStyle7.NullValue = Nothing
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Dokumenty_KwotaVAT.DefaultCellStyle = DataGridViewCellStyle7
        Me.DGV_Dokumenty_KwotaVAT.HeaderText = "VAT"
        Me.DGV_Dokumenty_KwotaVAT.Name = "DGV_Dokumenty_KwotaVAT"
        Me.DGV_Dokumenty_KwotaVAT.Width = 51
        '
        'DGV_Dokumenty_ID
        '
        Me.DGV_Dokumenty_ID.DataPropertyName = "DGV_Dokumenty_ID"
        Me.DGV_Dokumenty_ID.HeaderText = "ID"
        Me.DGV_Dokumenty_ID.Name = "DGV_Dokumenty_ID"
        Me.DGV_Dokumenty_ID.Visible = False
        Me.DGV_Dokumenty_ID.Width = 43
        '
        'DGV_Kontrahenci
        '
        Me.DGV_Kontrahenci.AllowUserToAddRows = False
        Me.DGV_Kontrahenci.AllowUserToDeleteRows = False
        Me.DGV_Kontrahenci.AllowUserToResizeColumns = False
        Me.DGV_Kontrahenci.AllowUserToResizeRows = False
        DataGridViewCellStyle8.BackColor = System.Drawing.Color.LightYellow
        Me.DGV_Kontrahenci.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DGV_Kontrahenci.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.DGV_Kontrahenci.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.DGV_Kontrahenci.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_Kontrahenci.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.Color.LightBlue
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Kontrahenci.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DGV_Kontrahenci.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Kontrahenci.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_Kontrahenci_Kod, Me.DGV_Kontrahenci_Nazwa, Me.DGV_Kontrahenci_ID})
        Me.DGV_Kontrahenci.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGV_Kontrahenci.Location = New System.Drawing.Point(3, 36)
        Me.DGV_Kontrahenci.MultiSelect = False
        Me.DGV_Kontrahenci.Name = "DGV_Kontrahenci"
        Me.DGV_Kontrahenci.RowHeadersVisible = False
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.Color.Black
        Me.DGV_Kontrahenci.RowsDefaultCellStyle = DataGridViewCellStyle10
        Me.DGV_Kontrahenci.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Kontrahenci.Size = New System.Drawing.Size(398, 358)
        Me.DGV_Kontrahenci.TabIndex = 92
        '
        'DGV_Kontrahenci_Kod
        '
        Me.DGV_Kontrahenci_Kod.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DGV_Kontrahenci_Kod.DataPropertyName = "DGV_Kontrahenci_Kod"
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Kontrahenci_Kod.DefaultCellStyle = DataGridViewCellStyle11
        Me.DGV_Kontrahenci_Kod.HeaderText = "Akronim/NIP"
        Me.DGV_Kontrahenci_Kod.Name = "DGV_Kontrahenci_Kod"
        Me.DGV_Kontrahenci_Kod.Width = 91
        '
        'DGV_Kontrahenci_Nazwa
        '
        Me.DGV_Kontrahenci_Nazwa.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGV_Kontrahenci_Nazwa.DataPropertyName = "DGV_Kontrahenci_Nazwa"
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Kontrahenci_Nazwa.DefaultCellStyle = DataGridViewCellStyle12
        Me.DGV_Kontrahenci_Nazwa.HeaderText = "Nazwa"
        Me.DGV_Kontrahenci_Nazwa.Name = "DGV_Kontrahenci_Nazwa"
        '
        'DGV_Kontrahenci_ID
        '
        Me.DGV_Kontrahenci_ID.DataPropertyName = "DGV_Kontrahenci_ID"
        Me.DGV_Kontrahenci_ID.HeaderText = "id"
        Me.DGV_Kontrahenci_ID.Name = "DGV_Kontrahenci_ID"
        Me.DGV_Kontrahenci_ID.Visible = False
        Me.DGV_Kontrahenci_ID.Width = 40
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(3, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 13)
        Me.Label2.TabIndex = 94
        Me.Label2.Text = "Dokumenty odczytane z pliku:"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Location = New System.Drawing.Point(12, 99)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DGV_Kontrahenci)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DGV_Dokumenty)
        Me.SplitContainer1.Size = New System.Drawing.Size(825, 401)
        Me.SplitContainer1.SplitterDistance = 411
        Me.SplitContainer1.TabIndex = 102
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(3, 12)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(148, 13)
        Me.Label3.TabIndex = 99
        Me.Label3.Text = "Kontrahenci odczytani z pliku:"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.BackColor = System.Drawing.Color.Transparent
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 27)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(825, 66)
        Me.TableLayoutPanel1.TabIndex = 103
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button_Zapisz)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(415, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(407, 60)
        Me.Panel1.TabIndex = 80
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button_Wczytaj)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(406, 60)
        Me.Panel2.TabIndex = 81
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(849, 546)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = "Import z XML do Optimy"
        Me.Controls.SetChildIndex(Me.SplitContainer1, 0)
        Me.Controls.SetChildIndex(Me.TableLayoutPanel1, 0)
        CType(Me.DGV_Dokumenty, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Kontrahenci, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Public WithEvents Button_Wczytaj As Button
    Public WithEvents Button_Zapisz As Button
    Friend WithEvents DGV_Dokumenty As DataGridView
    Friend WithEvents DGV_Kontrahenci As DataGridView
    Friend WithEvents Label2 As Label
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents Label3 As Label
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents DGV_Dokumenty_Numer As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dokumenty_Nazwa As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dokumenty_KwotaNetto As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dokumenty_KwotaVAT As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Dokumenty_ID As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Kontrahenci_Kod As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Kontrahenci_Nazwa As DataGridViewTextBoxColumn
    Friend WithEvents DGV_Kontrahenci_ID As DataGridViewTextBoxColumn
End Class
