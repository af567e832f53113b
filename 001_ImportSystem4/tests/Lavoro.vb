' I lavori di frmMain che non usano il database: avvio, struttura, associazioni, configurazione, anteprima.
Public Class Lavoro
    ''' <summary>
    ''' The test sheet. Its header row is Intestazioni, in column order.
    ''' </summary>
    Private ReadOnly Listino As String = Path.Combine(Cartella, "data/listino.xls")
    ''' <summary>
    ''' The 16 import fields, in the order lstHeaderImport lists them and in the order of the
    ''' preview's columns (checked below).
    ''' </summary>
    Private ReadOnly Campi() As String = {"CODICE_FORNITORE", "DENOMINAZIONE", "PRZ_ACQUISTO", "PRZ_VENDITA", "BARCODE", "GIACENZA", "MARCA", "CATEGORIA",
        "GRUPPO", "FORNITORE", "PESO", "UMV", "UMA", "ARTICOLI_IN_CONFEZIONE", "GIACENZA_CONF", "BARCODE_CONF"}
    Private ReadOnly Intestazioni() As String = {"Codice", "Descrizione", "Acquisto", "Vendita", "EAN", "Qta", "Marca", "Categoria", "Gruppo",
        "Fornitore", "Peso", "UMV", "UMA", "Pezzi conf", "Qta conf", "EAN conf"}

    ''' <summary>
    ''' Selects the two names by value, then clicks Associa. No dialog opens, so Clicca only
    ''' collects messages.
    ''' </summary>
    Private Sub Associa(ByVal F As frmMain, ByVal Excel As String, ByVal Import As String)
        F.lstHeaderExcel.SelectedItem = Excel
        F.lstHeaderImport.SelectedItem = Import
        Clicca(F.btnAssocia)
    End Sub

    <Fact>
    Public Sub Avvio_elenca_i_campi_e_carica_la_configurazione_accanto_al_programma()
        ' A Configurazione.cis next to the program is loaded when the form opens. Finally deletes
        ' it so the other tests start with no bindings.
        Dim Cis As String = Application.StartupPath & "/Configurazione.cis"
        File.WriteAllLines(Cis, {"Codice : CODICE_FORNITORE", "Vendita : PRZ_VENDITA"})
        Try
            Using F As frmMain = ApriForm()
                ' Title is the program name plus a three-part version number.
                Assert.Matches("^ImportSystem v\d+\.\d+\.\d+$", F.Text)
                Assert.Equal({"Codice : CODICE_FORNITORE", "Vendita : PRZ_VENDITA"}, F.lstBind.Items.Cast(Of String))
                ' Bound import fields are removed from the free list; the rest keep Campi's order.
                Assert.Equal(Campi.Except({"CODICE_FORNITORE", "PRZ_VENDITA"}), F.lstHeaderImport.Items.Cast(Of String))
                F.txtFileExcel.Text = Listino
                Clicca(F.btnCaricaHeader)
                ' Loading the headers later also leaves out the sheet names that are already
                ' bound.
                Assert.Equal(Intestazioni.Except({"Codice", "Vendita"}), F.lstHeaderExcel.Items.Cast(Of String))
            End Using
        Finally
            File.Delete(Cis)
        End Try
    End Sub

    <Fact>
    Public Sub Carica_struttura_elenca_le_intestazioni_del_file_scelto()
        Using F As frmMain = ApriForm()
            F.txtFileExcel.Text = "nonesiste.xls"
            ' A missing file gives one message and leaves the list empty.
            Assert.Equal({"File inesistente!"}, Clicca(F.btnCaricaHeader))
            Assert.Empty(F.lstHeaderExcel.Items)
            ' Clicca answers the open dialog with Listino, and the form copies the chosen path
            ' into the text box.
            Clicca(F.btnApriFile, Listino)
            Assert.Equal(Listino, F.txtFileExcel.Text)
            ' A successful header load shows no message.
            Assert.Empty(Clicca(F.btnCaricaHeader))
            Assert.Equal(Intestazioni, F.lstHeaderExcel.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub Associa_e_disassocia_spostano_i_nomi_tra_gli_elenchi()
        Using F As frmMain = ApriForm()
            ' Checks run in this order: no headers loaded, no sheet column selected, no import
            ' field selected.
            Assert.Equal({"Nessun campo del file excel specificato!"}, Clicca(F.btnAssocia))
            F.txtFileExcel.Text = Listino
            Clicca(F.btnCaricaHeader)
            Assert.Equal({"Specificare una colonna del file excel!"}, Clicca(F.btnAssocia))
            F.lstHeaderExcel.SelectedItem = "Vendita"
            Assert.Equal({"Specificare una colonna del file import!"}, Clicca(F.btnAssocia))
            Associa(F, "Vendita", "PRZ_VENDITA")
            Assert.Equal({"Vendita : PRZ_VENDITA"}, F.lstBind.Items.Cast(Of String))
            Assert.DoesNotContain("Vendita", F.lstHeaderExcel.Items.Cast(Of String))
            Assert.DoesNotContain("PRZ_VENDITA", F.lstHeaderImport.Items.Cast(Of String))
            ' Disassocia removes the selected binding and puts both names back in their lists.
            F.lstBind.SelectedIndex = 0
            Clicca(F.btnDisassocia)
            Assert.Empty(F.lstBind.Items)
            Assert.Contains("Vendita", F.lstHeaderExcel.Items.Cast(Of String))
            Assert.Contains("PRZ_VENDITA", F.lstHeaderImport.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub Salva_e_carica_configurazione()
        ' Unique temporary path, so runs do not clash.
        Dim Cis As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".cis")
        Using F As frmMain = ApriForm()
            F.txtFileExcel.Text = Listino
            Clicca(F.btnCaricaHeader)
            Associa(F, "Codice", "CODICE_FORNITORE")
            Associa(F, "Qta", "GIACENZA")
            Assert.Equal({"Salvataggio completato!"}, Clicca(F.btnSalvaConfigurazione, Cis))
        End Using
        ' One line per binding, written as "sheet name : field", in the order the bindings were
        ' made.
        Assert.Equal({"Codice : CODICE_FORNITORE", "Qta : GIACENZA"}, File.ReadAllLines(Cis))
        Using F As frmMain = ApriForm()
            F.txtFileExcel.Text = Listino
            Clicca(F.btnCaricaHeader)
            ' Loading a configuration after the headers removes the bound names from both lists.
            Clicca(F.btnCaricaConfigurazione, Cis)
            Assert.Equal(File.ReadAllLines(Cis), F.lstBind.Items.Cast(Of String))
            Assert.Equal(Intestazioni.Except({"Codice", "Qta"}), F.lstHeaderExcel.Items.Cast(Of String))
            Assert.Equal(Campi.Except({"CODICE_FORNITORE", "GIACENZA"}), F.lstHeaderImport.Items.Cast(Of String))
        End Using
    End Sub

    <Fact>
    Public Sub Carica_dati_mostra_una_riga_per_riga_del_foglio()
        Using F As frmMain = ApriForm()
            F.txtFileExcel.Text = Listino
            ' Without bindings, no preview table is set.
            Assert.Equal({"Nessuna colonna associata!"}, Clicca(F.btnCaricaDati))
            Assert.Null(F.dgAnteprima.DataSource)
            Clicca(F.btnCaricaConfigurazione, Path.Combine(Cartella, "data/listino.cis"))
            Clicca(F.btnCaricaDati)
            Dim Dati As DataTable = F.dgAnteprima.DataSource
            ' Preview columns are named after the import fields, in Campi's order, not after the
            ' sheet headers.
            Assert.Equal(Campi, Dati.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName))
            ' Three rows: the header row is not a data row.
            Assert.Equal(3, Dati.Rows.Count)
            ' Every value comes back as text, such as "2.5" and "10".
            Assert.Equal({"F002", "Quaderno A4", "1", "2.5", "8000000000028", "10", "Pigna", "Cancelleria", "Scuola", "Rossi SRL", "0.2", "PZ", "PZ",
                "10", "2", "8000000000998"}, Dati.Rows(1).ItemArray)
            ' An empty cell becomes DBNull.
            Assert.Equal(DBNull.Value, Dati.Rows(2)("ARTICOLI_IN_CONFEZIONE"))
            Dim Cis As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".cis")
            File.WriteAllLines(Cis, {"Nome : DENOMINAZIONE"})
            Clicca(F.btnCaricaConfigurazione, Cis)
            ' A binding whose sheet name is missing from the file is reported when the data is
            ' loaded, not when the configuration is loaded.
            Assert.Equal({"Colonna Nome non trovata nel file excel!"}, Clicca(F.btnCaricaDati))
        End Using
    End Sub
End Class
