<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.lstHeaderExcel = New System.Windows.Forms.ListBox
        Me.btnCaricaHeader = New System.Windows.Forms.Button
        Me.txtFileExcel = New System.Windows.Forms.TextBox
        Me.lstHeaderImport = New System.Windows.Forms.ListBox
        Me.lstBind = New System.Windows.Forms.ListBox
        Me.btnAssocia = New System.Windows.Forms.Button
        Me.btnDisassocia = New System.Windows.Forms.Button
        Me.btnCaricaDati = New System.Windows.Forms.Button
        Me.btnApriFile = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.dgAnteprima = New System.Windows.Forms.DataGridView
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnSalvaConfigurazione = New System.Windows.Forms.Button
        Me.btnCaricaConfigurazione = New System.Windows.Forms.Button
        Me.pbProgresso = New System.Windows.Forms.ProgressBar
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.lblStato = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblAzione = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnImporta = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.rdbControlloDenominazioneArticolo = New System.Windows.Forms.RadioButton
        Me.rdbControlloCodice = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.rdbSommaGiacenza = New System.Windows.Forms.RadioButton
        Me.rdbRettificaGiacenza = New System.Windows.Forms.RadioButton
        Me.chkAggPeso = New System.Windows.Forms.CheckBox
        Me.chkAggGiacenza = New System.Windows.Forms.CheckBox
        Me.chkAggArtInConf = New System.Windows.Forms.CheckBox
        Me.chkAggMarca = New System.Windows.Forms.CheckBox
        Me.chkAggCategoria = New System.Windows.Forms.CheckBox
        Me.chkAggFornitore = New System.Windows.Forms.CheckBox
        Me.chkAggDenominazione = New System.Windows.Forms.CheckBox
        Me.chkAggPrzAcquisto = New System.Windows.Forms.CheckBox
        Me.chkAggPrzVendita = New System.Windows.Forms.CheckBox
        Me.chkRiprendi = New System.Windows.Forms.CheckBox
        Me.txtRigaInizio = New System.Windows.Forms.TextBox
        Me.chkSaltaDuplicati = New System.Windows.Forms.CheckBox
        CType(Me.dgAnteprima, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstHeaderExcel
        '
        Me.lstHeaderExcel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstHeaderExcel.FormattingEnabled = True
        Me.lstHeaderExcel.ItemHeight = 16
        Me.lstHeaderExcel.Location = New System.Drawing.Point(12, 241)
        Me.lstHeaderExcel.Name = "lstHeaderExcel"
        Me.lstHeaderExcel.Size = New System.Drawing.Size(186, 100)
        Me.lstHeaderExcel.TabIndex = 0
        '
        'btnCaricaHeader
        '
        Me.btnCaricaHeader.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCaricaHeader.Location = New System.Drawing.Point(124, 41)
        Me.btnCaricaHeader.Name = "btnCaricaHeader"
        Me.btnCaricaHeader.Size = New System.Drawing.Size(126, 41)
        Me.btnCaricaHeader.TabIndex = 1
        Me.btnCaricaHeader.Text = "1 - Carica struttura"
        Me.btnCaricaHeader.UseVisualStyleBackColor = True
        '
        'txtFileExcel
        '
        Me.txtFileExcel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFileExcel.Location = New System.Drawing.Point(12, 12)
        Me.txtFileExcel.Name = "txtFileExcel"
        Me.txtFileExcel.Size = New System.Drawing.Size(748, 22)
        Me.txtFileExcel.TabIndex = 2
        Me.txtFileExcel.Text = "C:\Users\ZALVAZO\Desktop\dranomex.xls"
        '
        'lstHeaderImport
        '
        Me.lstHeaderImport.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstHeaderImport.FormattingEnabled = True
        Me.lstHeaderImport.ItemHeight = 16
        Me.lstHeaderImport.Location = New System.Drawing.Point(207, 241)
        Me.lstHeaderImport.Name = "lstHeaderImport"
        Me.lstHeaderImport.Size = New System.Drawing.Size(186, 100)
        Me.lstHeaderImport.TabIndex = 3
        '
        'lstBind
        '
        Me.lstBind.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstBind.FormattingEnabled = True
        Me.lstBind.ItemHeight = 16
        Me.lstBind.Location = New System.Drawing.Point(485, 241)
        Me.lstBind.Name = "lstBind"
        Me.lstBind.Size = New System.Drawing.Size(333, 100)
        Me.lstBind.TabIndex = 4
        '
        'btnAssocia
        '
        Me.btnAssocia.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAssocia.Location = New System.Drawing.Point(407, 247)
        Me.btnAssocia.Name = "btnAssocia"
        Me.btnAssocia.Size = New System.Drawing.Size(70, 40)
        Me.btnAssocia.TabIndex = 5
        Me.btnAssocia.Text = ">"
        Me.btnAssocia.UseVisualStyleBackColor = True
        '
        'btnDisassocia
        '
        Me.btnDisassocia.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDisassocia.Location = New System.Drawing.Point(407, 293)
        Me.btnDisassocia.Name = "btnDisassocia"
        Me.btnDisassocia.Size = New System.Drawing.Size(70, 40)
        Me.btnDisassocia.TabIndex = 6
        Me.btnDisassocia.Text = "<"
        Me.btnDisassocia.UseVisualStyleBackColor = True
        '
        'btnCaricaDati
        '
        Me.btnCaricaDati.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCaricaDati.Location = New System.Drawing.Point(256, 41)
        Me.btnCaricaDati.Name = "btnCaricaDati"
        Me.btnCaricaDati.Size = New System.Drawing.Size(126, 41)
        Me.btnCaricaDati.TabIndex = 7
        Me.btnCaricaDati.Text = "2 - Carica dati"
        Me.btnCaricaDati.UseVisualStyleBackColor = True
        '
        'btnApriFile
        '
        Me.btnApriFile.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApriFile.Location = New System.Drawing.Point(766, 12)
        Me.btnApriFile.Name = "btnApriFile"
        Me.btnApriFile.Size = New System.Drawing.Size(49, 22)
        Me.btnApriFile.TabIndex = 8
        Me.btnApriFile.Text = "..."
        Me.btnApriFile.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 225)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Colonne file excel:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(204, 225)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Colonne import:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(482, 225)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(119, 16)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Colonne associate:"
        '
        'dgAnteprima
        '
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgAnteprima.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgAnteprima.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgAnteprima.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgAnteprima.Location = New System.Drawing.Point(12, 361)
        Me.dgAnteprima.Name = "dgAnteprima"
        Me.dgAnteprima.Size = New System.Drawing.Size(806, 199)
        Me.dgAnteprima.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(12, 344)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Anteprima dati:"
        '
        'btnSalvaConfigurazione
        '
        Me.btnSalvaConfigurazione.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalvaConfigurazione.Location = New System.Drawing.Point(709, 43)
        Me.btnSalvaConfigurazione.Name = "btnSalvaConfigurazione"
        Me.btnSalvaConfigurazione.Size = New System.Drawing.Size(106, 41)
        Me.btnSalvaConfigurazione.TabIndex = 14
        Me.btnSalvaConfigurazione.Text = "Salva configurazione"
        Me.btnSalvaConfigurazione.UseVisualStyleBackColor = True
        '
        'btnCaricaConfigurazione
        '
        Me.btnCaricaConfigurazione.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCaricaConfigurazione.Location = New System.Drawing.Point(12, 41)
        Me.btnCaricaConfigurazione.Name = "btnCaricaConfigurazione"
        Me.btnCaricaConfigurazione.Size = New System.Drawing.Size(106, 41)
        Me.btnCaricaConfigurazione.TabIndex = 15
        Me.btnCaricaConfigurazione.Text = "0 - Carica configurazione"
        Me.btnCaricaConfigurazione.UseVisualStyleBackColor = True
        '
        'pbProgresso
        '
        Me.pbProgresso.Location = New System.Drawing.Point(12, 567)
        Me.pbProgresso.Name = "pbProgresso"
        Me.pbProgresso.Size = New System.Drawing.Size(806, 24)
        Me.pbProgresso.TabIndex = 16
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStato, Me.lblAzione})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 599)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(831, 22)
        Me.StatusStrip1.TabIndex = 17
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'lblStato
        '
        Me.lblStato.Name = "lblStato"
        Me.lblStato.Size = New System.Drawing.Size(43, 17)
        Me.lblStato.Text = "Pronto"
        '
        'lblAzione
        '
        Me.lblAzione.Name = "lblAzione"
        Me.lblAzione.Size = New System.Drawing.Size(0, 17)
        '
        'btnImporta
        '
        Me.btnImporta.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImporta.Location = New System.Drawing.Point(388, 41)
        Me.btnImporta.Name = "btnImporta"
        Me.btnImporta.Size = New System.Drawing.Size(117, 41)
        Me.btnImporta.TabIndex = 21
        Me.btnImporta.Text = "3 - Avvia importazione"
        Me.btnImporta.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rdbControlloDenominazioneArticolo)
        Me.GroupBox1.Controls.Add(Me.rdbControlloCodice)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 85)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(803, 36)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = False
        '
        'rdbControlloDenominazioneArticolo
        '
        Me.rdbControlloDenominazioneArticolo.AutoSize = True
        Me.rdbControlloDenominazioneArticolo.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbControlloDenominazioneArticolo.Location = New System.Drawing.Point(202, 11)
        Me.rdbControlloDenominazioneArticolo.Name = "rdbControlloDenominazioneArticolo"
        Me.rdbControlloDenominazioneArticolo.Size = New System.Drawing.Size(236, 20)
        Me.rdbControlloDenominazioneArticolo.TabIndex = 31
        Me.rdbControlloDenominazioneArticolo.Text = "Controlla per denominazione articolo"
        Me.rdbControlloDenominazioneArticolo.UseVisualStyleBackColor = True
        '
        'rdbControlloCodice
        '
        Me.rdbControlloCodice.AutoSize = True
        Me.rdbControlloCodice.Checked = True
        Me.rdbControlloCodice.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbControlloCodice.Location = New System.Drawing.Point(9, 11)
        Me.rdbControlloCodice.Name = "rdbControlloCodice"
        Me.rdbControlloCodice.Size = New System.Drawing.Size(187, 20)
        Me.rdbControlloCodice.TabIndex = 30
        Me.rdbControlloCodice.TabStop = True
        Me.rdbControlloCodice.Text = "Controlla per codice articolo"
        Me.rdbControlloCodice.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rdbSommaGiacenza)
        Me.GroupBox2.Controls.Add(Me.rdbRettificaGiacenza)
        Me.GroupBox2.Controls.Add(Me.chkAggPeso)
        Me.GroupBox2.Controls.Add(Me.chkAggGiacenza)
        Me.GroupBox2.Controls.Add(Me.chkAggArtInConf)
        Me.GroupBox2.Controls.Add(Me.chkAggMarca)
        Me.GroupBox2.Controls.Add(Me.chkAggCategoria)
        Me.GroupBox2.Controls.Add(Me.chkAggFornitore)
        Me.GroupBox2.Controls.Add(Me.chkAggDenominazione)
        Me.GroupBox2.Controls.Add(Me.chkAggPrzAcquisto)
        Me.GroupBox2.Controls.Add(Me.chkAggPrzVendita)
        Me.GroupBox2.Controls.Add(Me.chkRiprendi)
        Me.GroupBox2.Controls.Add(Me.txtRigaInizio)
        Me.GroupBox2.Controls.Add(Me.chkSaltaDuplicati)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 124)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(803, 93)
        Me.GroupBox2.TabIndex = 40
        Me.GroupBox2.TabStop = False
        '
        'rdbSommaGiacenza
        '
        Me.rdbSommaGiacenza.AutoSize = True
        Me.rdbSommaGiacenza.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbSommaGiacenza.Location = New System.Drawing.Point(672, 65)
        Me.rdbSommaGiacenza.Name = "rdbSommaGiacenza"
        Me.rdbSommaGiacenza.Size = New System.Drawing.Size(127, 20)
        Me.rdbSommaGiacenza.TabIndex = 52
        Me.rdbSommaGiacenza.TabStop = True
        Me.rdbSommaGiacenza.Text = "Somma giacenza"
        Me.rdbSommaGiacenza.UseVisualStyleBackColor = True
        '
        'rdbRettificaGiacenza
        '
        Me.rdbRettificaGiacenza.AutoSize = True
        Me.rdbRettificaGiacenza.Checked = True
        Me.rdbRettificaGiacenza.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdbRettificaGiacenza.Location = New System.Drawing.Point(537, 65)
        Me.rdbRettificaGiacenza.Name = "rdbRettificaGiacenza"
        Me.rdbRettificaGiacenza.Size = New System.Drawing.Size(129, 20)
        Me.rdbRettificaGiacenza.TabIndex = 51
        Me.rdbRettificaGiacenza.TabStop = True
        Me.rdbRettificaGiacenza.Text = "Rettifica giacenza"
        Me.rdbRettificaGiacenza.UseVisualStyleBackColor = True
        '
        'chkAggPeso
        '
        Me.chkAggPeso.AutoSize = True
        Me.chkAggPeso.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggPeso.Location = New System.Drawing.Point(603, 39)
        Me.chkAggPeso.Name = "chkAggPeso"
        Me.chkAggPeso.Size = New System.Drawing.Size(110, 20)
        Me.chkAggPeso.TabIndex = 50
        Me.chkAggPeso.Text = "Aggiorna peso"
        Me.chkAggPeso.UseVisualStyleBackColor = True
        '
        'chkAggGiacenza
        '
        Me.chkAggGiacenza.AutoSize = True
        Me.chkAggGiacenza.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggGiacenza.Location = New System.Drawing.Point(403, 66)
        Me.chkAggGiacenza.Name = "chkAggGiacenza"
        Me.chkAggGiacenza.Size = New System.Drawing.Size(134, 20)
        Me.chkAggGiacenza.TabIndex = 49
        Me.chkAggGiacenza.Text = "Aggiorna giacenza"
        Me.chkAggGiacenza.UseVisualStyleBackColor = True
        '
        'chkAggArtInConf
        '
        Me.chkAggArtInConf.AutoSize = True
        Me.chkAggArtInConf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggArtInConf.Location = New System.Drawing.Point(204, 66)
        Me.chkAggArtInConf.Name = "chkAggArtInConf"
        Me.chkAggArtInConf.Size = New System.Drawing.Size(200, 20)
        Me.chkAggArtInConf.TabIndex = 48
        Me.chkAggArtInConf.Text = "Aggiorna articoli in confezione"
        Me.chkAggArtInConf.UseVisualStyleBackColor = True
        '
        'chkAggMarca
        '
        Me.chkAggMarca.AutoSize = True
        Me.chkAggMarca.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggMarca.Location = New System.Drawing.Point(479, 39)
        Me.chkAggMarca.Name = "chkAggMarca"
        Me.chkAggMarca.Size = New System.Drawing.Size(118, 20)
        Me.chkAggMarca.TabIndex = 47
        Me.chkAggMarca.Text = "Aggiorna marca"
        Me.chkAggMarca.UseVisualStyleBackColor = True
        '
        'chkAggCategoria
        '
        Me.chkAggCategoria.AutoSize = True
        Me.chkAggCategoria.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggCategoria.Location = New System.Drawing.Point(338, 40)
        Me.chkAggCategoria.Name = "chkAggCategoria"
        Me.chkAggCategoria.Size = New System.Drawing.Size(135, 20)
        Me.chkAggCategoria.TabIndex = 46
        Me.chkAggCategoria.Text = "Aggiorna categoria"
        Me.chkAggCategoria.UseVisualStyleBackColor = True
        '
        'chkAggFornitore
        '
        Me.chkAggFornitore.AutoSize = True
        Me.chkAggFornitore.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggFornitore.Location = New System.Drawing.Point(204, 40)
        Me.chkAggFornitore.Name = "chkAggFornitore"
        Me.chkAggFornitore.Size = New System.Drawing.Size(128, 20)
        Me.chkAggFornitore.TabIndex = 45
        Me.chkAggFornitore.Text = "Aggiorna fornitore"
        Me.chkAggFornitore.UseVisualStyleBackColor = True
        '
        'chkAggDenominazione
        '
        Me.chkAggDenominazione.AutoSize = True
        Me.chkAggDenominazione.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggDenominazione.Location = New System.Drawing.Point(540, 14)
        Me.chkAggDenominazione.Name = "chkAggDenominazione"
        Me.chkAggDenominazione.Size = New System.Drawing.Size(169, 20)
        Me.chkAggDenominazione.TabIndex = 44
        Me.chkAggDenominazione.Text = "Aggiorna denominazione"
        Me.chkAggDenominazione.UseVisualStyleBackColor = True
        '
        'chkAggPrzAcquisto
        '
        Me.chkAggPrzAcquisto.AutoSize = True
        Me.chkAggPrzAcquisto.Checked = True
        Me.chkAggPrzAcquisto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAggPrzAcquisto.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggPrzAcquisto.Location = New System.Drawing.Point(368, 13)
        Me.chkAggPrzAcquisto.Name = "chkAggPrzAcquisto"
        Me.chkAggPrzAcquisto.Size = New System.Drawing.Size(174, 20)
        Me.chkAggPrzAcquisto.TabIndex = 43
        Me.chkAggPrzAcquisto.Text = "Aggiorna prezzo acquisto"
        Me.chkAggPrzAcquisto.UseVisualStyleBackColor = True
        '
        'chkAggPrzVendita
        '
        Me.chkAggPrzVendita.AutoSize = True
        Me.chkAggPrzVendita.Checked = True
        Me.chkAggPrzVendita.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAggPrzVendita.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAggPrzVendita.Location = New System.Drawing.Point(204, 14)
        Me.chkAggPrzVendita.Name = "chkAggPrzVendita"
        Me.chkAggPrzVendita.Size = New System.Drawing.Size(165, 20)
        Me.chkAggPrzVendita.TabIndex = 42
        Me.chkAggPrzVendita.Text = "Aggiorna prezzo vendita"
        Me.chkAggPrzVendita.UseVisualStyleBackColor = True
        '
        'chkRiprendi
        '
        Me.chkRiprendi.AutoSize = True
        Me.chkRiprendi.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkRiprendi.Location = New System.Drawing.Point(6, 45)
        Me.chkRiprendi.Name = "chkRiprendi"
        Me.chkRiprendi.Size = New System.Drawing.Size(134, 20)
        Me.chkRiprendi.TabIndex = 41
        Me.chkRiprendi.Text = "Riprendi dalla riga:"
        Me.chkRiprendi.UseVisualStyleBackColor = True
        '
        'txtRigaInizio
        '
        Me.txtRigaInizio.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRigaInizio.Location = New System.Drawing.Point(138, 45)
        Me.txtRigaInizio.Name = "txtRigaInizio"
        Me.txtRigaInizio.Size = New System.Drawing.Size(47, 22)
        Me.txtRigaInizio.TabIndex = 40
        '
        'chkSaltaDuplicati
        '
        Me.chkSaltaDuplicati.AutoSize = True
        Me.chkSaltaDuplicati.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSaltaDuplicati.Location = New System.Drawing.Point(6, 19)
        Me.chkSaltaDuplicati.Name = "chkSaltaDuplicati"
        Me.chkSaltaDuplicati.Size = New System.Drawing.Size(109, 20)
        Me.chkSaltaDuplicati.TabIndex = 39
        Me.chkSaltaDuplicati.Text = "Salta duplicati"
        Me.chkSaltaDuplicati.UseVisualStyleBackColor = True
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(831, 621)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnImporta)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.pbProgresso)
        Me.Controls.Add(Me.btnCaricaConfigurazione)
        Me.Controls.Add(Me.btnSalvaConfigurazione)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.dgAnteprima)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnApriFile)
        Me.Controls.Add(Me.btnCaricaDati)
        Me.Controls.Add(Me.btnDisassocia)
        Me.Controls.Add(Me.btnAssocia)
        Me.Controls.Add(Me.lstBind)
        Me.Controls.Add(Me.lstHeaderImport)
        Me.Controls.Add(Me.txtFileExcel)
        Me.Controls.Add(Me.btnCaricaHeader)
        Me.Controls.Add(Me.lstHeaderExcel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ImportSystem 4.0"
        CType(Me.dgAnteprima, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstHeaderExcel As System.Windows.Forms.ListBox
    Friend WithEvents btnCaricaHeader As System.Windows.Forms.Button
    Friend WithEvents txtFileExcel As System.Windows.Forms.TextBox
    Friend WithEvents lstHeaderImport As System.Windows.Forms.ListBox
    Friend WithEvents lstBind As System.Windows.Forms.ListBox
    Friend WithEvents btnAssocia As System.Windows.Forms.Button
    Friend WithEvents btnDisassocia As System.Windows.Forms.Button
    Friend WithEvents btnCaricaDati As System.Windows.Forms.Button
    Friend WithEvents btnApriFile As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents dgAnteprima As System.Windows.Forms.DataGridView
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnSalvaConfigurazione As System.Windows.Forms.Button
    Friend WithEvents btnCaricaConfigurazione As System.Windows.Forms.Button
    Friend WithEvents pbProgresso As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents lblStato As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblAzione As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnImporta As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbControlloDenominazioneArticolo As System.Windows.Forms.RadioButton
    Friend WithEvents rdbControlloCodice As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rdbSommaGiacenza As System.Windows.Forms.RadioButton
    Friend WithEvents rdbRettificaGiacenza As System.Windows.Forms.RadioButton
    Friend WithEvents chkAggPeso As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggGiacenza As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggArtInConf As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggMarca As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggCategoria As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggFornitore As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggDenominazione As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggPrzAcquisto As System.Windows.Forms.CheckBox
    Friend WithEvents chkAggPrzVendita As System.Windows.Forms.CheckBox
    Friend WithEvents chkRiprendi As System.Windows.Forms.CheckBox
    Friend WithEvents txtRigaInizio As System.Windows.Forms.TextBox
    Friend WithEvents chkSaltaDuplicati As System.Windows.Forms.CheckBox

End Class
