' "3 - Avvia importazione" di frmMain contro il server SQL di prova, con le 16 colonne associate.
Public Class Importazione
    Implements IDisposable

    ''' <summary>
    ''' One test server per instance; Dispose kills it.
    ''' </summary>
    Private ReadOnly Server As Process
    Private ReadOnly F As frmMain

    ''' <summary>
    ''' xUnit builds a new instance for each Fact, so every test gets its own server process, its
    ''' own new database file and its own form, starting from empty tables.
    ''' </summary>
    Public Sub New()
        Dim Porta As Integer
        ' AvviaServer fills Porta by reference with a free port. ApriForm must come after it,
        ' because it writes that port into Impostazioni.xml before frmMain is created.
        Server = AvviaServer(Porta)
        F = ApriForm(Porta)
        ' Binds all 16 columns from listino.cis before any test runs. Clicca types this path into
        ' the open dialog.
        Clicca(F.btnCaricaConfigurazione, Path.Combine(Cartella, "data/listino.cis"))
    End Sub

    ''' <summary>
    ''' Disposes the form first, then stops the server process.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        F.Dispose()
        Server.Kill()
    End Sub

    ''' <summary>
    ''' Steps run in the order the form needs: sheet path, header load, data preview, then import.
    ''' Clicca answers Yes to every MsgBox. Only the messages of the import click are returned.
    ''' </summary>
    Private Function Importa(ByVal Foglio As String) As List(Of String)
        F.txtFileExcel.Text = Path.Combine(Cartella, "data", Foglio)
        Clicca(F.btnCaricaHeader)
        Clicca(F.btnCaricaDati)
        Return Clicca(F.btnImporta)
    End Function

    ''' <summary>
    ''' First column of the first row of the query.
    ''' </summary>
    Private Function Valore(ByVal Q As String) As Object
        Return F.DB.QueryFirstRow(Q)(0)
    End Function

    <Fact>
    Public Sub La_prima_importazione_crea_articoli_confezione_e_anagrafiche()
        ' The confirmation question comes first and the completion message second; the array
        ' checks both their order and their count.
        Assert.Equal({"Procedere con l'importazione dei dati?", "Importazione completata!"}, Importa("listino.xls"))
        ' Three sheet rows, all new: 3 inserted, none updated or discarded.
        Assert.Equal("Articoli inseriti 3 Articoli aggiornati 0 Articoli scartati 0", F.lblAzione.Text)
        ' Whole numbers are written as Long (7L) because Assert.Equal compares the boxed values
        ' one by one, so they must match the type QueryFirstRow returns, not only the value.
        Assert.Equal({"Colla l'Uhu", 0.8, 1.9, "8000000000035", 7L, "Uhu", "Adesivi", "Bianchi SPA", "Scuola"}, F.DB.QueryFirstRow(
            "SELECT A.DENOMINAZIONE, F.PREZZO, L.PREZZOVENDITA, B.CODEBARCODE, G.GIACENZA, M.DENOMINAZIONE, C.DENOMINAZIONE, FO.DENOMINAZIONE, GR.DENOMINAZIONE " &
            "FROM ANAARTICOLI A JOIN ARTICOLI_FORNITORI F ON F.CODARTICOLO = A.CODARTICOLO JOIN ARTICOLI_LISTINI L ON L.CODARTICOLO = A.CODARTICOLO " &
            "JOIN BARCODES_ARTICOLI B ON B.CODARTICOLO = A.CODARTICOLO JOIN REV_GIACENZE_PRODOTTI_ATTUALE G ON G.CODPRODOTTO = A.CODARTICOLO " &
            "JOIN MARCHE M ON M.CODMARCA = A.CODMARCA JOIN CATEGORIE C ON C.CODCATEGORIA = A.CODCATEGORIA JOIN FORNITORI FO ON FO.CODFORNITORE = F.CODFORNITORE " &
            "JOIN GRUPPI GR ON GR.CODGRUPPO = A.CODGRUPPO WHERE F.CODARTFORNITORE = 'F003'").ItemArray)
        ' F002 is sold in a package of 10. The package has its own barcode, and its stock of 2 is
        ' read from the same stock view, keyed by the package code.
        Assert.Equal({10L, "8000000000998", 2L}, F.DB.QueryFirstRow("SELECT C.QUANTITA, B.CODEBARCODE, G.GIACENZA FROM ARTICOLI_FORNITORI F " &
            "JOIN ARTICOLI_CONFEZIONI AC ON AC.CODARTICOLO = F.CODARTICOLO JOIN CONFEZIONI C ON C.CODCONFEZIONE = AC.CODCONFEZIONE " &
            "JOIN BARCODES_CONFEZIONI B ON B.CODCONFEZIONE = C.CODCONFEZIONE JOIN REV_GIACENZE_PRODOTTI_ATTUALE G ON G.CODPRODOTTO = C.CODCONFEZIONE " &
            "WHERE F.CODARTFORNITORE = 'F002'").ItemArray)
        ' Counts in order: articles, categories, brands, suppliers, groups. With 3 articles but
        ' only 2 categories, 2 suppliers and 1 group, rows that share a name reuse one record.
        Assert.Equal({3L, 2L, 3L, 2L, 1L}, F.DB.QueryFirstRow("SELECT (SELECT COUNT(*) FROM ANAARTICOLI), (SELECT COUNT(*) FROM CATEGORIE), " &
            "(SELECT COUNT(*) FROM MARCHE), (SELECT COUNT(*) FROM FORNITORI), (SELECT COUNT(*) FROM GRUPPI)").ItemArray)
    End Sub

    <Fact>
    Public Sub La_seconda_importazione_aggiorna_prezzi_e_aggiunge_i_barcode()
        Importa("listino.xls")
        ' Adds a second price list and links F001 to it at price 1.
        F.DB.Execute("INSERT INTO LISTINI VALUES ('1LI000002', 'LISTINO INGROSSO', 0); " &
            "INSERT INTO ARTICOLI_LISTINI SELECT CODARTICOLO, '1LI000002', 1 FROM ARTICOLI_FORNITORI WHERE CODARTFORNITORE = 'F001'")
        Importa("listino2.xls")
        Assert.Equal("Articoli inseriti 0 Articoli aggiornati 3 Articoli scartati 0", F.lblAzione.Text)
        ' Still 1 after listino2, so the import leaves prices on the other list untouched.
        Assert.Equal(1.0, Valore("SELECT PREZZOVENDITA FROM ARTICOLI_LISTINI WHERE CODLISTINO = '1LI000002'"))
        ' F001 has 2 barcodes: the first import's barcode is kept and listino2's is added.
        Assert.Equal({0.6, 1.5, 2L}, F.DB.QueryFirstRow("SELECT F.PREZZO, L.PREZZOVENDITA, (SELECT COUNT(*) FROM BARCODES_ARTICOLI B WHERE B.CODARTICOLO = F.CODARTICOLO) " &
            "FROM ARTICOLI_FORNITORI F JOIN ARTICOLI_LISTINI L ON L.CODARTICOLO = F.CODARTICOLO WHERE F.CODARTFORNITORE = 'F001'").ItemArray)
        ' No new articles: all three rows of listino2 matched existing ones.
        Assert.Equal(3L, Valore("SELECT COUNT(*) FROM ANAARTICOLI"))
    End Sub

    <Fact>
    Public Sub Celle_vuote_o_decimali_e_nuovi_articoli_in_confezione_dopo_un_barcode_aggiunto()
        Importa("listino.xls")
        Assert.Equal({"Procedere con l'importazione dei dati?", "Importazione completata!"}, Importa("listino3.xls"))
        ' listino3 adds one article (F004) and updates the other two.
        Assert.Equal("Articoli inseriti 1 Articoli aggiornati 2 Articoli scartati 0", F.lblAzione.Text)
        ' F004 arrives in a package of 6, with stock 4 and a package barcode.
        Assert.Equal({4L, 6L, "8000000000097"}, F.DB.QueryFirstRow("SELECT G.GIACENZA, C.QUANTITA, B.CODEBARCODE FROM ARTICOLI_FORNITORI F " &
            "JOIN REV_GIACENZE_PRODOTTI_ATTUALE G ON G.CODPRODOTTO = F.CODARTICOLO JOIN ARTICOLI_CONFEZIONI AC ON AC.CODARTICOLO = F.CODARTICOLO " &
            "JOIN CONFEZIONI C ON C.CODCONFEZIONE = AC.CODCONFEZIONE JOIN BARCODES_CONFEZIONI B ON B.CODCONFEZIONE = C.CODCONFEZIONE " &
            "WHERE F.CODARTFORNITORE = 'F004'").ItemArray)
        ' F002's package quantity stays 10 after listino3.
        Assert.Equal(10L, Valore("SELECT C.QUANTITA FROM ARTICOLI_FORNITORI F JOIN ARTICOLI_CONFEZIONI AC ON AC.CODARTICOLO = F.CODARTICOLO " &
            "JOIN CONFEZIONI C ON C.CODCONFEZIONE = AC.CODCONFEZIONE WHERE F.CODARTFORNITORE = 'F002'"))
    End Sub

    <Fact>
    Public Sub Il_controllo_per_denominazione_trova_gli_articoli_esistenti()
        ' Matching by name instead of by code still finds all three articles: 0 inserted, 3
        ' updated.
        F.rdbControlloDenominazioneArticolo.Checked = True
        Importa("listino.xls")
        Importa("listino2.xls")
        Assert.Equal("Articoli inseriti 0 Articoli aggiornati 3 Articoli scartati 0", F.lblAzione.Text)
        Assert.Equal(3L, Valore("SELECT COUNT(*) FROM ANAARTICOLI"))
    End Sub

    <Fact>
    Public Sub Salta_duplicati_non_aggiorna_gli_articoli_esistenti()
        Importa("listino.xls")
        F.chkSaltaDuplicati.Checked = True
        Importa("listino2.xls")
        ' With duplicates skipped, 2 existing rows are discarded and only 1 is updated.
        Assert.Equal("Articoli inseriti 0 Articoli aggiornati 1 Articoli scartati 2", F.lblAzione.Text)
        ' F001's price stays at 0.5, where listino2 would otherwise set 0.6, as the second test
        ' shows.
        Assert.Equal(0.5, Valore("SELECT PREZZO FROM ARTICOLI_FORNITORI WHERE CODARTFORNITORE = 'F001'"))
    End Sub

    <Fact>
    Public Sub Riprendi_dalla_riga_parte_dalla_riga_data()
        F.chkRiprendi.Checked = True
        ' A start row that is not a number is caught only after the confirmation, and the import
        ' stops with the error message.
        F.txtRigaInizio.Text = "due"
        Assert.Equal({"Procedere con l'importazione dei dati?", "Riga di inizio non valida!"}, Importa("listino.xls"))
        F.txtRigaInizio.Text = "2"
        ' Starting from row 2 creates a single article, F003's "Colla l'Uhu".
        Importa("listino.xls")
        Assert.Equal({1L, "Colla l'Uhu"}, F.DB.QueryFirstRow("SELECT COUNT(*), MAX(DENOMINAZIONE) FROM ANAARTICOLI").ItemArray)
    End Sub

    <Fact>
    Public Sub Somma_aggiunge_e_Rettifica_sostituisce_la_giacenza()
        Const Giacenza As String = "SELECT G.GIACENZA FROM REV_GIACENZE_PRODOTTI_ATTUALE G JOIN ARTICOLI_FORNITORI F ON F.CODARTICOLO = G.CODPRODOTTO WHERE F.CODARTFORNITORE = 'F001'"
        Importa("listino.xls")
        F.chkAggGiacenza.Checked = True
        F.rdbSommaGiacenza.Checked = True
        Importa("listino2.xls")
        ' The same file is imported twice below. If Rettifica sets the stock to the sheet's value,
        ' 3, then Somma's 8 is that 3 added to the 5 left by the first import.
        Assert.Equal(8L, Valore(Giacenza))
        F.rdbRettificaGiacenza.Checked = True
        Importa("listino2.xls")
        Assert.Equal(3L, Valore(Giacenza))
    End Sub
End Class
