Option Explicit On
Imports System.IO
Imports GemBox.Spreadsheet
Imports LIQL
''' <summary>
''' Binds column headers from the first worksheet of an .xls file to a fixed set of import fields.
''' Each binding is stored in lstBind as "ExcelHeader : IMPORT_FIELD". AnteprimaDati turns those
''' bindings into a preview table shown in dgAnteprima, and Importa writes that table row by row
''' into the retail database, creating lookup records and articles as needed.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' Set once at load from DB_RETAIL.InitDB; every DB.Query and DB.Execute in the form runs
    ''' through it, so it must be assigned before any list or import action.
    ''' </summary>
    Public DB As LIQL_DB
    ''' <summary>
    ''' Fixed settings path handed to DB_RETAIL.InitDB at load; the form reads no other settings
    ''' source.
    ''' </summary>
    Private FileImpostazioni As String = "C:\Progetti_Retail\MASTER\Configs\Impostazioni.xml"
    Private DB_RETAIL As New DB_Retail
    ''' <summary>
    ''' Shared workbook and its cached first worksheet. DB_WS is set by CaricaHeaderExcel or
    ''' AnteprimaDati and cleared to Nothing when a new file is picked, which makes the next preview
    ''' reload the workbook.
    ''' </summary>
    Private DB_EXCEL As New ExcelFile
    Private DB_WS As ExcelWorksheet
    ''' <summary>
    ''' Used only as a schema: its column names are the import field names shown in lstHeaderImport,
    ''' and they must match the names Importa reads from each preview row.
    ''' </summary>
    Private dtImportHeader As DataTable
    Private drImportHeader As DataRow
    Private ColStart As Integer = 0
    Private RowStart As Integer = 0
    ''' <summary>
    ''' Shared SQL text buffer: the lookup functions and Importa all overwrite it, so its content is
    ''' valid only until the next call that builds a statement.
    ''' </summary>
    Private Q As String = ""
    ''' <summary>
    ''' Shared query result; CodiceGruppo, CodiceCategoria, CodiceMarca, CodiceFornitore and
    ''' CodiceArticoloByCodArtForn all replace it, so Importa re-queries after calling them instead
    ''' of relying on an earlier result.
    ''' </summary>
    Private dtTemp As DataTable
    Private drTemp As DataRow


    ''' <summary>
    ''' The order matters: the database must be initialised before anything queries it, and the
    ''' import field list must be filled before a saved configuration removes its bound fields. At
    ''' load time no Excel header is loaded yet, so only the import side of a saved binding is
    ''' removed from the lists.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "ImportSystem v" & GetVersion()
        DB = DB_RETAIL.InitDB(FileImpostazioni)
        CaricaHeaderImport()
        If File.Exists(Application.StartupPath & "\Configurazione.cis") Then
            CaricaConfigurazione(Application.StartupPath & "\Configurazione.cis")
        End If
    End Sub

    ''' <summary>
    ''' Every column is added by name only and so is typed String; the order here is the order the
    ''' fields appear in lstHeaderImport.
    ''' </summary>
    Private Sub CreaImportHeader()
        dtImportHeader = New DataTable("IMPORT_HEADER")
        dtImportHeader.Columns.Add("CODICE_FORNITORE")
        dtImportHeader.Columns.Add("DENOMINAZIONE")
        dtImportHeader.Columns.Add("PRZ_ACQUISTO")
        dtImportHeader.Columns.Add("PRZ_VENDITA")
        dtImportHeader.Columns.Add("BARCODE")
        dtImportHeader.Columns.Add("GIACENZA")
        dtImportHeader.Columns.Add("MARCA")
        dtImportHeader.Columns.Add("CATEGORIA")
        dtImportHeader.Columns.Add("GRUPPO")
        dtImportHeader.Columns.Add("FORNITORE")
        dtImportHeader.Columns.Add("PESO")
        dtImportHeader.Columns.Add("UMV")
        dtImportHeader.Columns.Add("UMA")
        dtImportHeader.Columns.Add("ARTICOLI_IN_CONFEZIONE")
        dtImportHeader.Columns.Add("GIACENZA_CONF")
        dtImportHeader.Columns.Add("BARCODE_CONF")
    End Sub

    ''' <summary>
    ''' Reads header names from row 0 of worksheet 0, fills lstHeaderExcel with them, then drops any
    ''' header already used by a binding so it cannot be bound twice.
    ''' </summary>
    Private Sub CaricaHeaderExcel(ByVal FileExcel As String, Optional ByVal Foglio As Integer = 0, Optional ByVal RigaInizio As Integer = 0, Optional ByVal ColonnaInizio As Integer = 0)
        Try
            Dim EC As ExcelColumn
            Dim N As String

            ' Loading here also caches DB_WS, so a following preview reuses this worksheet without
            ' reading the file again.
            DB_EXCEL.LoadXls(FileExcel)
            DB_WS = DB_EXCEL.Worksheets(0)

            If DB_WS.Columns.Count = 0 Then
                MsgBox("Header non valido!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            lstHeaderExcel.Items.Clear()
            ' Each column's first cell is taken as its header; cells with no value are skipped, so
            ' the list can be shorter than the column count.
            For Each EC In DB_WS.Columns
                N = EC.Cells(0).Value
                If Not IsNothing(N) Then
                    lstHeaderExcel.Items.Add(N)
                End If
            Next

            Dim NLB As String
            Dim A() As String
            Dim Temp As String
            ' Each binding is split on ":" and the trimmed left part is the Excel header, so a
            ' header name containing a colon would be cut at that colon. Removing an item
            ' invalidates the running For Each, so after each removal Continue Do restarts the
            ' scan; Exit Do is reached only after a full pass removes nothing.
            For Each NLB In lstBind.Items
                A = NLB.Split(":")
                Do
                    For Each Temp In lstHeaderExcel.Items
                        If Temp.Trim = A(0).Trim Then
                            lstHeaderExcel.Items.Remove(Temp)
                            Continue Do
                        End If
                    Next
                    Exit Do
                Loop
            Next
        Catch ex As Exception
            ' A load or read error is only reported; the lists keep whatever state they reached
            ' before the failure.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the schema each time and lists its column names, so lstHeaderImport always starts
    ''' from the full set of import fields.
    ''' </summary>
    Private Sub CaricaHeaderImport()
        CreaImportHeader()
        lstHeaderImport.Items.Clear()
        Dim DC As DataColumn
        For Each DC In dtImportHeader.Columns
            lstHeaderImport.Items.Add(DC.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Checks the path before loading so that a missing file gives a message rather than a library
    ''' exception.
    ''' </summary>
    Private Sub btnCaricaStruttura_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaricaHeader.Click
        If Not File.Exists(txtFileExcel.Text) Then
            MsgBox("File inesistente!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        CaricaHeaderExcel(txtFileExcel.Text, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Uses the text of the current selection in each list, stores the pair, then takes both names
    ''' out of the available lists so each header and field can be bound only once.
    ''' </summary>
    Private Sub btnAssocia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAssocia.Click
        Dim ColonnaExcel As String = lstHeaderExcel.Text
        Dim ColonnaImport As String = lstHeaderImport.Text

        ' This check comes before the selection check, because with an empty list the selected
        ' text is also empty and the message would be misleading.
        If lstHeaderExcel.Items.Count = 0 Then
            MsgBox("Nessun campo del file excel specificato!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If ColonnaExcel.Trim = "" Then
            MsgBox("Specificare una colonna del file excel!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If ColonnaImport.Trim = "" Then
            MsgBox("Specificare una colonna del file import!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The " : " separator lets later readers split on ":" and trim. For example, "Prezzo :
        ' PRZ_ACQUISTO" splits to "Prezzo " and " PRZ_ACQUISTO", which trim to the two names.
        lstBind.Items.Add(ColonnaExcel.Trim & " : " & ColonnaImport.Trim)

        Dim currentItem As String

        ' Removing from Items also changes SelectedItems during enumeration, so each removal
        ' restarts the loop; the same pattern follows for the import list.
        Do
            For Each currentItem In lstHeaderExcel.SelectedItems
                lstHeaderExcel.Items.Remove(currentItem)
                Continue Do
            Next
            Exit Do
        Loop

        Do
            For Each currentItem In lstHeaderImport.SelectedItems
                lstHeaderImport.Items.Remove(currentItem)
                Continue Do
            Next
            Exit Do
        Loop

    End Sub

    ''' <summary>
    ''' For each selected binding, both names are appended back to the end of their lists, not to
    ''' their original positions, and the binding is removed. The loop restarts after each removal
    ''' because SelectedItems changes underneath the enumeration.
    ''' </summary>
    Private Sub RimuoviAssociazione()
        Dim currentItem As String
        Dim Elementi() As String
        Do
            For Each currentItem In lstBind.SelectedItems
                Elementi = currentItem.Split(CChar(":"))
                lstHeaderExcel.Items.Add(Elementi(0).Trim)
                lstHeaderImport.Items.Add(Elementi(1).Trim)
                lstBind.Items.Remove(currentItem)
                Continue Do
            Next
            Exit Do
        Loop
    End Sub

    Private Sub lstBind_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBind.DoubleClick
        RimuoviAssociazione()
    End Sub

    Private Sub btnDisassocia_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisassocia.Click
        RimuoviAssociazione()
    End Sub

    ''' <summary>
    ''' Only .xls files are offered, matching the LoadXls call used for reading.
    ''' </summary>
    Private Sub btnApriFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApriFile.Click
        Dim DIALOGO As New OpenFileDialog()

        DIALOGO.Filter = "File Excel *.xls|*.xls"
        If DIALOGO.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        txtFileExcel.Text = DIALOGO.FileName
        ' Clearing the cached worksheet forces AnteprimaDati to load the newly chosen file. The
        ' header list is not refreshed until btnCaricaHeader is pressed.
        DB_WS = Nothing
    End Sub

    Private Sub btnCaricaDati_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaricaDati.Click
        ' When AnteprimaDati exits early it returns Nothing, so the grid is emptied and btnImporta
        ' then refuses to run.
        dgAnteprima.DataSource = AnteprimaDati()
    End Sub

    ''' <summary>
    ''' Builds a table with one String column per binding, named after the import field. It first
    ''' creates one row per data row filled with empty strings, then fills each column from the
    ''' Excel column whose header matches. Row 0 of the sheet is treated as the header and data
    ''' starts at row 1.
    ''' </summary>
    Private Function AnteprimaDati() As DataTable
        If lstBind.Items.Count = 0 Then
            MsgBox("Nessuna colonna associata!", MsgBoxStyle.Exclamation)
            Exit Function
        End If

        Dim NLB As String
        Dim A() As String
        Dim CX As String = ""
        Dim CY As String = ""
        ' This local variable hides the form-level RowStart; the value 1 skips the header row.
        Dim RowStart As Integer = 1

        Dim dtDati As New DataTable("DATI")
        Dim drDati As DataRow

        ' Column names come from the import side of each binding. Columns.Add throws if two
        ' bindings name the same import field.
        For Each NLB In lstBind.Items
            A = NLB.Split(CChar(":"))
            CX = A(0).Trim
            CY = A(1).Trim
            dtDati.Columns.Add(CY)
        Next

        ' Reuses the worksheet cached by CaricaHeaderExcel when present, otherwise loads the file
        ' named in the text box.
        If IsNothing(DB_WS) Then
            DB_EXCEL.LoadXls(txtFileExcel.Text)
            DB_WS = DB_EXCEL.Worksheets(0)
        End If

        Dim IndexRows As Integer
        ' Pre-creating every row lets the column-by-column pass below address rows by index. For
        ' example, with Rows.Count = 11, sheet rows 1 to 10 become table rows 0 to 9.
        For IndexRows = RowStart To DB_WS.Rows.Count - 1
            drDati = dtDati.NewRow
            For Each NLB In lstBind.Items
                A = NLB.Split(CChar(":"))
                CY = A(1).Trim
                drDati.Item(CY) = ""
            Next
            dtDati.Rows.Add(drDati)
        Next

        Dim IndexCol As Integer

        For Each NLB In lstBind.Items
            A = NLB.Split(CChar(":"))
            CX = A(0).Trim
            CY = A(1).Trim

            ' The header is matched by trimmed, case-insensitive text on row 0. If any bound
            ' header is missing, the whole preview is abandoned and Nothing is returned.
            IndexCol = CellIndex(DB_WS, CX, 0, 0)
            If IndexCol = -1 Then
                MsgBox("Colonna " & CX & " non trovata nel file excel!", MsgBoxStyle.Exclamation)
                Exit Function
            End If

            For IndexRows = RowStart To DB_WS.Rows.Count - 1
                ' A cell's value is converted to text with the current culture, so a numeric cell
                ' holding 3.5 becomes "3,5" under an Italian culture. An empty cell yields
                ' Nothing, which the DataRow stores as DBNull; Importa tests for this on some
                ' fields.
                Dim ValoreCella As String = DB_WS.Rows(IndexRows).Cells(IndexCol).Value
                Dim drRiga As DataRow = dtDati.Rows(IndexRows - RowStart)
                For Each HeaderExcel As String In lstBind.Items
                    A = NLB.Split(CChar(":"))
                    CY = A(1).Trim
                    drRiga.Item(CY) = ValoreCella
                Next
            Next
        Next

        Return dtDati
    End Function


    ''' <summary>
    ''' Scans row 0 from ColStart and returns the index of the first header equal to Valore after
    ''' trimming and lower-casing; for example, " Prezzo " matches "prezzo". Returns -1 when no
    ''' column matches, and headers with no value are skipped.
    ''' </summary>
    Private Function CellIndex(ByVal Ws As ExcelWorksheet, ByVal Valore As String, _
                               Optional ByVal Row As Integer = 0, Optional ByVal ColStart As Integer = 0) As Integer
        Dim Intestazione As String = ""
        Dim i As Integer = 0

        For i = ColStart To Ws.Columns.Count - 1
            Intestazione = Ws.Rows(0).Cells(i).Value
            If Not IsNothing(Intestazione) AndAlso Intestazione.Trim.ToLower = Valore.Trim.ToLower Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Writes each binding as one line in the same "Excel : Import" form used in lstBind, so
    ''' CaricaConfigurazione can read it back unchanged. With no bindings it returns before any
    ''' dialog is shown.
    ''' </summary>
    Private Sub btnSalvaConfigurazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSalvaConfigurazione.Click
        Dim newConfig As New SaveFileDialog()

        If lstBind.Items.Count = 0 Then
            Exit Sub
        End If

        newConfig.Filter = "Configurazione import system *.cis|*.cis"
        If newConfig.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' The array is sized to the item count so CopyTo fills it exactly; the items are the
        ' binding strings themselves.
        Dim configLines(0 To lstBind.Items.Count - 1) As String
        lstBind.Items.CopyTo(configLines, 0)

        IO.File.WriteAllLines(newConfig.FileName, configLines)

        MsgBox("Salvataggio completato!", MsgBoxStyle.Information)

    End Sub

    Private Sub btnCaricaConfigurazione_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCaricaConfigurazione.Click
        ' Called with no argument, so the user picks the file through a dialog.
        CaricaConfigurazione()
    End Sub

    Private Sub btnImporta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImporta.Click
        ' Both the no-source and the no-rows cases are rejected before the confirmation prompt.
        If IsNothing(dgAnteprima.DataSource) Then
            MsgBox("Nessun dato da inserire!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If dgAnteprima.Rows.Count = 0 Then
            MsgBox("Nessun dato da inserire!", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        If MsgBox("Procedere con l'importazione dei dati?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.Critical) = MsgBoxResult.Yes Then
            ' The resume value is a 0-based index into the preview table, not a sheet row:
            ' entering 5 skips preview rows 0 to 4, which are sheet rows 1 to 5 below the header.
            If chkRiprendi.Checked Then
                If Not IsNumeric(txtRigaInizio.Text) Then
                    MsgBox("Riga di inizio non valida!", MsgBoxStyle.Exclamation)
                    Exit Sub
                Else
                    Importa(CInt(txtRigaInizio.Text))
                End If
            Else
                Importa(0)
            End If
        End If

    End Sub

    ''' <summary>
    ''' An empty argument opens a picker; a non-empty one is used as given. Each line must contain a
    ''' colon, because the part after it is read as the import field and a line without one has no
    ''' second element. The bound names are taken out of both available lists, and each line is then
    ''' added verbatim as a binding.
    ''' </summary>
    Private Sub CaricaConfigurazione(Optional ByVal fileConfigurazione As String = "")
        If Not fileConfigurazione.Trim = "" Then

        Else
            Dim openConfig As New OpenFileDialog()
            openConfig.Filter = "Configurazione import system *.cis|*.cis"
            If openConfig.ShowDialog() = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            fileConfigurazione = openConfig.FileName
        End If

        Dim configLines() As String = System.IO.File.ReadAllLines(fileConfigurazione)

        ' Only the bindings are cleared; the available lists are not refilled here.
        lstBind.Items.Clear()

        Dim Config As String
        Dim ConfigLineSplitted() As String
        For Each Config In configLines
            ConfigLineSplitted = Config.Split(CType(":", Char))
            Dim item1 As String
            ' The same restart-after-remove pattern used elsewhere: a match is removed, the scan
            ' begins again, and the loop ends after a pass that removes nothing.
            Do
                For Each item1 In lstHeaderExcel.Items
                    If item1.Trim = ConfigLineSplitted(0).Trim Then
                        lstHeaderExcel.Items.Remove(item1)
                        Continue Do
                    End If
                Next
                Exit Do
            Loop
            Do
                For Each item1 In lstHeaderImport.Items
                    If item1.Trim = ConfigLineSplitted(1).Trim Then
                        lstHeaderImport.Items.Remove(item1)
                        Continue Do
                    End If
                Next
                Exit Do
            Loop
            lstBind.Items.Add(Config)
        Next
    End Sub

  
    ''' <summary>
    ''' For each preview row from RigaInizio, parses the fields and resolves group, category, brand
    ''' and supplier codes, creating any that are missing. It then looks up an existing article. If
    ''' one is found, the code links barcodes and applies the updates the checkboxes select. If none
    ''' is found, it inserts a new article, with a package when a units-per-package count is given.
    ''' Every one of the 16 import fields is read by name, so the preview must contain all of them.
    ''' </summary>
    Private Sub Importa(Optional ByVal RigaInizio As Integer = 0)

        ' This is the table built by AnteprimaDati, so its values are strings or DBNull.
        Dim DT As DataTable = dgAnteprima.DataSource
        Dim DR As DataRow
        Dim IDX As Integer = 0
        Dim ArticoliInseriti As Integer = 0
        Dim ArticoliAggiornati As Integer = 0
        Dim ArticoliScartati As Integer = 0

        ' Read once, so changing the checkbox during the import has no effect on the running loop.
        Dim saltaDuplicati As Boolean = chkSaltaDuplicati.Checked

        Dim Categoria As String = ""
        Dim Gruppo As String = ""
        Dim Marca As String = ""
        Dim Denominazione As String = ""
        Dim Fornitore As String = ""

        Dim CodiceArticolo As String = ""
        Dim Barcode As String = ""
        Dim CodArtFornitore As String = ""

        Dim Giacenza As Integer = 0

        Dim PrezzoAcquisto As Decimal = 0
        Dim PrezzoVendita As Decimal = 0
        Dim Peso As Decimal = 0

        Dim Conf As String = ""

        Dim UMV As String = ""
        Dim UMA As String = ""
        Dim ArticoliInConfezione As String = ""
        Dim GiacenzaConfezioni As Integer = 0
        Dim BarcodeConfezioni As String = ""

        Dim CodCategoria As String
        Dim CodMarca As String
        Dim CodGruppo As String
        Dim CodFornitore As String

        ' Reset for each found article and set when an extra barcode is attached to it; in
        ' skip-duplicates mode this moves the row from the discarded count to the updated count.
        Dim Articolo_Nuovo_InConf As Boolean = False

        ' With 10 rows and RigaInizio 0 the maximum is 9, and the bar goes from 0 to 9 as IDX -
        ' RigaInizio. Math.Max keeps the maximum at 0 when RigaInizio is at or past the last row.
        pbProgresso.Maximum = Math.Max(DT.Rows.Count - RigaInizio - 1, 0)
        pbProgresso.Value = 0

        For IDX = RigaInizio To DT.Rows.Count - 1
            DR = DT.Rows(IDX)
            ' These fields are assigned straight to String variables with no DBNull branch, so a
            ' DBNull value here cannot be converted and raises an exception.
            Categoria = DR.Item("CATEGORIA")
            Marca = DR.Item("MARCA")
            Gruppo = DR.Item("GRUPPO")
            Denominazione = DR.Item("DENOMINAZIONE")
            Fornitore = DR.Item("FORNITORE")
            If IsDBNull(DR.Item("BARCODE")) Then
                Barcode = ""
            Else
                Barcode = DR.Item("BARCODE")
            End If
            CodArtFornitore = DR.Item("CODICE_FORNITORE")

            ' OrElse stops the "NULL" comparison from running on DBNull. A comma is turned into a
            ' dot and parsed with the invariant culture, then the Decimal is stored in an Integer
            ' with banker's rounding: "3,5" becomes 3.5 and then 4, while "2,5" becomes 2.
            If IsDBNull(DR.Item("GIACENZA")) OrElse DR.Item("GIACENZA") = "NULL" Then
                Giacenza = 0
            Else
                If DR.Item("GIACENZA").trim = "" Then
                    Giacenza = 0
                Else
                    Giacenza = Convert.ToDecimal(DR.Item("GIACENZA").replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                End If
            End If

            ' Only blank text maps to 0. Unlike the quantity, the price is parsed with the current
            ' culture and with no DBNull branch.
            If DR.Item("PRZ_ACQUISTO").trim = "" Then
                PrezzoAcquisto = 0
            Else
                PrezzoAcquisto = Convert.ToDecimal(DR.Item("PRZ_ACQUISTO"))
            End If

            If DR.Item("PRZ_VENDITA").trim = "" Then
                PrezzoVendita = 0
            Else
                PrezzoVendita = Convert.ToDecimal(DR.Item("PRZ_VENDITA"))
            End If

            ' DBNull and blank text both give 0, which also stops weight updates later on because
            ' those require Peso > 0.
            If IsDBNull(DR.Item("PESO")) Then
                Peso = 0
            Else
                If DR.Item("PESO").trim = "" Then
                    Peso = 0
                Else
                    Peso = Convert.ToDecimal(DR.Item("PESO"))
                End If
            End If

            UMV = DR.Item("UMV")
            UMA = DR.Item("UMA")

            ' The variable is a String, so it holds "0" or the parsed count as text; later code
            ' compares it both as text (Trim = "") and as a number (> 0, CDbl).
            If IsDBNull(DR.Item("ARTICOLI_IN_CONFEZIONE")) Then
                ArticoliInConfezione = 0
            Else
                If DR.Item("ARTICOLI_IN_CONFEZIONE").trim = "" Then
                    ArticoliInConfezione = 0
                Else
                    ArticoliInConfezione = Convert.ToInt32(DR.Item("ARTICOLI_IN_CONFEZIONE"))
                End If
            End If

            If IsDBNull(DR.Item("GIACENZA_CONF")) Then
                GiacenzaConfezioni = 0
            Else
                If DR.Item("GIACENZA_CONF").trim = "" Then
                    GiacenzaConfezioni = 0
                Else
                    GiacenzaConfezioni = Convert.ToInt32(DR.Item("GIACENZA_CONF"))
                End If
            End If


            ' The package barcode defaults to an empty string; the package barcode steps below run
            ' only when it is non-blank.
            If IsDBNull(DR.Item("BARCODE_CONF")) Then
                BarcodeConfezioni = ""
            Else
                BarcodeConfezioni = DR.Item("BARCODE_CONF")
            End If

            ' The group is resolved first because a new category is created under CodGruppo. Each
            ' call may insert a missing record, and each one overwrites Q and dtTemp.
            CodGruppo = CodiceGruppo(Gruppo)
            CodCategoria = CodiceCategoria(Categoria, CodGruppo)
            CodMarca = CodiceMarca(Marca)
            CodFornitore = CodiceFornitore(Fornitore)

            ''controlla se l'articolo esiste tramite il codice fornitore cli associato
            If rdbControlloCodice.Checked Then
                ' The article is matched either by supplier article code or by exact description,
                ' depending on which radio button is checked; rows flagged ELIMINATO are ignored.
                Q = "SELECT CODARTICOLO FROM ARTICOLI_FORNITORI WHERE CODARTFORNITORE = '" & DB.CorreggiApici(CodArtFornitore.Trim) & "' AND ELIMINATO = 0"
            ElseIf rdbControlloDenominazioneArticolo.Checked Then
                Q = "SELECT CODARTICOLO FROM ANAARTICOLI WHERE DENOMINAZIONE = '" & DB.CorreggiApici(Denominazione.Trim) & "' AND ELIMINATO = 0"
            End If
            dtTemp = DB.Query(Q, "0")

            ' When several articles match, the first returned row supplies CodiceArticolo.
            If dtTemp.Rows.Count > 0 Then
                Articolo_Nuovo_InConf = False
                CodiceArticolo = dtTemp.Rows(0).Item("CODARTICOLO")

                ''controlla se il barcode è associato all'articolo
                If Not Barcode.Trim = "" Then
                    ' The barcode is attached only if no undeleted row anywhere already uses it.
                    ' The article's first non-blank barcode is inserted with 'True' and any later
                    ' one with 'False', and the latter case marks the row through
                    ' Articolo_Nuovo_InConf.
                    Q = "SELECT * FROM BARCODES_ARTICOLI WHERE CODEBARCODE = '" & DB.CorreggiApici(Barcode.Trim) & "' AND ELIMINATO = 0"
                    dtTemp = DB.Query(Q, "0")
                    If dtTemp.Rows.Count = 0 Then ''non esiste controllare se articolo possiede già barcode principale
                        Q = "SELECT * FROM BARCODES_ARTICOLI WHERE CODARTICOLO = '" & CodiceArticolo.Trim & "' AND ELIMINATO = 0 AND RTRIM(CODEBARCODE) <> ''"
                        dtTemp = DB.Query(Q, "0")
                        If dtTemp.Rows.Count = 0 Then ''l'articolo non possiede ancora il barcode principale
                            Q = "EXEC SP_INSERT_BARCODES_ARTICOLI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & DB.CorreggiApici(Barcode.Trim) & "','" & CodiceArticolo & "','True','" & Now & "';"
                            DB.Execute(Q)
                        Else
                            Q = "EXEC SP_INSERT_BARCODES_ARTICOLI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & DB.CorreggiApici(Barcode.Trim) & "','" & CodiceArticolo & "','False','" & Now & "';"
                            DB.Execute(Q)
                            Articolo_Nuovo_InConf = True
                        End If
                    End If
                End If

                ''aggiorna
                If saltaDuplicati = False Then ''senza salta duplicati
                    ''qui vanno effettuati gli aggiornamenti
                    If chkAggPrzAcquisto.Checked Then
                        ''aggiorna prz acquisto in articoli fornitori
                        Q = "UPDATE ARTICOLI_FORNITORI SET PREZZO = " & Replace(PrezzoAcquisto, ",", ".") & " WHERE CODARTFORNITORE = '" & DB.CorreggiApici(CodArtFornitore.Trim) & "'"
                        ' The Decimal is turned into text with the current culture, and the comma
                        ' is swapped for a dot to form a SQL numeric literal: 12,5 becomes 12.5.
                        ' Every supplier row with this supplier code is updated.
                        DB.Execute(Q)
                    End If


                    ' The sale price is changed only on this article's rows that belong to a price
                    ' list with CORRENTE = 1.
                    If chkAggPrzVendita.Checked Then
                        ''aggiorna prz vendita in listino corrente
                        Q = "UPDATE ARTICOLI_LISTINI SET PREZZOVENDITA = " & Replace(PrezzoVendita, ",", ".") & " WHERE CODLISTINO IN " & _
                            "(SELECT A.CODLISTINO FROM ARTICOLI_LISTINI A INNER JOIN LISTINI B ON A.CODLISTINO = B.CODLISTINO WHERE B.CORRENTE = 1 "
                        Q &= "AND A.CODARTICOLO = '" & CodiceArticolo & "') AND CODARTICOLO = '" & CodiceArticolo & "'"
                        DB.Execute(Q)
                    End If

                    ' The new description is written first, then every replacement pair from
                    ' CARATTERIALTERNATIVI is applied in turn with SQL REPLACE. When pairs
                    ' overlap, the order of the returned rows affects the final text.
                    If chkAggDenominazione.Checked Then
                        Q = "UPDATE ANAARTICOLI SET DENOMINAZIONE = '" & DB.CorreggiApici(Denominazione) & "' WHERE CODARTICOLO = '" & CodiceArticolo & "' AND ELIMINATO = 0"
                        DB.Execute(Q)

                        Q = "SELECT * FROM CARATTERIALTERNATIVI"
                        dtTemp = DB.Query(Q, "0")
                        For Each drCarattere As DataRow In dtTemp.Rows
                            Q = "UPDATE ANAARTICOLI SET DENOMINAZIONE = REPLACE(DENOMINAZIONE,'" & DB.CorreggiApici(drCarattere.Item("NONCONSENTITO")) & "','" & _
                                DB.CorreggiApici(drCarattere.Item("ALTERNATIVO")) & "') WHERE CODARTICOLO = '" & CodiceArticolo & "' AND ELIMINATO = 0"
                            DB.Execute(Q)
                        Next
                    End If

                    ''aggiorna il codice fornitore associato all'articolo in articoli fornitori
                    If chkAggFornitore.Checked Then
                        ' Repoints every supplier row of this article to the resolved supplier
                        ' code.
                        Q = "UPDATE ARTICOLI_FORNITORI SET CODFORNITORE = '" & CodFornitore & "' WHERE CODARTICOLO = '" & CodiceArticolo & "'"
                        DB.Execute(Q)
                    End If

                    If chkAggCategoria.Checked Then
                        Q = "UPDATE ANAARTICOLI SET CODCATEGORIA = '" & CodCategoria & "' WHERE CODARTICOLO = '" & CodiceArticolo & "'"
                        DB.Execute(Q)
                    End If

                    If chkAggMarca.Checked Then
                        Q = "UPDATE ANAARTICOLI SET CODMARCA = '" & CodMarca & "' WHERE CODARTICOLO = '" & CodiceArticolo & "'"
                        DB.Execute(Q)
                    End If

                    ' A weight of 0 (missing or blank in the file) never overwrites the stored
                    ' weight.
                    If chkAggPeso.Checked And Peso > 0 Then
                        Q = "UPDATE ANAARTICOLI SET PESO = '" & Replace(Peso, ",", ".") & "' WHERE CODARTICOLO = '" & CodiceArticolo & "'"
                        DB.Execute(Q)
                    End If

                    ' Updates the quantity of the first undeleted package linked to the article;
                    ' nothing happens if the article has no package.
                    If chkAggArtInConf.Checked And ArticoliInConfezione > 0 Then
                        Dim CodiceConfezione As String = ""
                        Q = "SELECT CODCONFEZIONE FROM ARTICOLI_CONFEZIONI WHERE CODARTICOLO = '" & CodiceArticolo & "' AND ELIMINATO = 0"
                        Using dtTempConf1 As DataTable = DB.Query(Q, "0")
                            If dtTempConf1.Rows.Count > 0 Then
                                CodiceConfezione = dtTempConf1.Rows(0).Item("CODCONFEZIONE")
                                Q = "UPDATE CONFEZIONI SET QUANTITA = " & ArticoliInConfezione & " WHERE CODCONFEZIONE = '" & CodiceConfezione & "'"
                                DB.Execute(Q)
                            End If
                        End Using

                    End If

                    ' Uses the same first-package lookup. A package barcode follows the same rule
                    ' as the article barcode: it is skipped if already in use, inserted with
                    ' 'True' if it is the package's first barcode, and with 'False' otherwise.
                    If ArticoliInConfezione > 0 Then
                        Q = "SELECT CODCONFEZIONE FROM ARTICOLI_CONFEZIONI WHERE CODARTICOLO = '" & CodiceArticolo & "' AND ELIMINATO = 0"
                        Using dtTempConf1 As DataTable = DB.Query(Q, "0")
                            If dtTempConf1.Rows.Count > 0 Then
                                Dim CodiceConfezione2 As String = ""
                                CodiceConfezione2 = dtTempConf1.Rows(0).Item("CODCONFEZIONE")
                                If chkAggArtInConf.Checked Then
                                    Q = "UPDATE CONFEZIONI SET QUANTITA = " & ArticoliInConfezione & " WHERE CODCONFEZIONE = '" & CodiceConfezione2 & "'"
                                    DB.Execute(Q)
                                End If


                                If Not BarcodeConfezioni.Trim = "" Then
                                    Q = "SELECT * FROM BARCODES_CONFEZIONI WHERE CODEBARCODE = '" & DB.CorreggiApici(BarcodeConfezioni.Trim) & "' AND ELIMINATO = 0"
                                    dtTemp = DB.Query(Q, "0")
                                    If dtTemp.Rows.Count = 0 Then ''non esiste controllare se articolo possiede già barcode principale
                                        Q = "SELECT * FROM BARCODES_CONFEZIONI WHERE CODCONFEZIONE = '" & CodiceConfezione2.Trim & "' AND ELIMINATO = 0 AND RTRIM(CODEBARCODE) <> ''"
                                        dtTemp = DB.Query(Q, "0")
                                        If dtTemp.Rows.Count = 0 Then ''l'articolo non possiede ancora il barcode principale
                                            Q = "EXEC SP_INSERT_BARCODES_CONFEZIONI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & DB.CorreggiApici(BarcodeConfezioni.Trim) & "','" & CodiceConfezione2 & "','True','" & Now & "';"
                                            DB.Execute(Q)
                                        Else
                                            Q = "EXEC SP_INSERT_BARCODES_CONFEZIONI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & DB.CorreggiApici(BarcodeConfezioni.Trim) & "','" & CodiceConfezione2 & "','False','" & Now & "';"
                                            DB.Execute(Q)
                                        End If
                                    End If
                                End If
                            End If
                        End Using
                    End If

                    If chkAggGiacenza.Checked Then
                        ' Correction mode writes the file quantity as the new stock. The other
                        ' mode adds it to the current value: a stock of 10 plus 3 from the file
                        ' gives 13. If the article has no current-stock row, @giacenza stays NULL
                        ' and so does the sum. Both batches take the operator from OPERATORI by
                        ' the 'amministratore' description.
                        If rdbRettificaGiacenza.Checked Then
                            Q = "DECLARE @qtaSingoli INT; DECLARE @utente NCHAR(16); select @utente = codoperatore from operatori where DENOMINAZIONE = 'amministratore'; "
                            Q &= "SET @qtaSingoli = cast(" & Giacenza & " as decimal(18,9)); "
                            Q = Q & "EXEC SP_REV_GIACENZE_PRODOTTI_STORICO_INSERT_FROM_GIACENZE '" & DB_RETAIL.Azienda & "',@utente,'" & CodiceArticolo & "',0," & Giacenza & ",0,20,'" & Now & "',0,1;"
                            DB.Execute(Q)
                        Else
                            Q = "DECLARE @qtaSingoli INT; DECLARE @giacenza INT; DECLARE @code NCHAR(16); DECLARE @utente NCHAR(16); select @utente = codoperatore from operatori where DENOMINAZIONE = 'amministratore'; "
                            Q &= "SELECT @giacenza = giacenza FROM REV_GIACENZE_PRODOTTI_ATTUALE WHERE CODPRODOTTO = '" & CodiceArticolo & "'; "
                            Q &= "SET @qtaSingoli = (cast(@giacenza as decimal(18,9)) + " & Giacenza & "); "
                            Q = Q & "EXEC SP_REV_GIACENZE_PRODOTTI_STORICO_INSERT_FROM_GIACENZE '" & DB_RETAIL.Azienda & "',@utente,'" & CodiceArticolo & "',0,@qtaSingoli,0,20,'" & Now & "',0,1;"
                            DB.Execute(Q)
                        End If
                    End If

                    ' Counted as updated whenever skip-duplicates is off, even if no update
                    ' checkbox is ticked.
                    ArticoliAggiornati += 1
                Else ''l'articolo esiste e si vuole saltare
                    If Articolo_Nuovo_InConf Then ''l'articolo esiste btu è la confezione di un articolo già esistente
                        ArticoliAggiornati += 1
                    Else
                        ArticoliScartati += 1
                    End If
                End If
            Else
                ' A new article is inserted as a single unit ('False', 'PEZZI') when no package
                ' count is given. The next progressive number is max(count) + 1 from
                ' CONTATOREARTICOLI, and the counter row is written in the same batch with that
                ' number.
                Articolo_Nuovo_InConf = False
                If ArticoliInConfezione.Trim = "" Or CDbl(ArticoliInConfezione.Trim) = 0 Then ''inserici solo un articolo
                    Q = "DECLARE @code NCHAR(16); DECLARE @utente NCHAR(16); select @utente = codoperatore from operatori where DENOMINAZIONE = 'amministratore'; "
                    Q &= "DECLARE @PROGID INT; SET @progid = (select max(count) + 1 from contatorearticoli); "
                    Q &= "EXECUTE SP_INSERT_ARTICOLI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "',@progid,0,'False',@utente,'" & DB_RETAIL.Azienda & "','" & Now & "','" & DB.CorreggiApici(Denominazione) & "','" & DB.CorreggiApici(Denominazione) & "',"
                    Q &= "'" & CodMarca & "','" & CodFornitore & "','" & DB.CorreggiApici(CodArtFornitore.Trim) & "','',0,0,0," & Replace(Peso, ",", ".") & ",'',0,1,'" & DB.CorreggiApici(UMA) & "','" & DB.CorreggiApici(UMV) & "',0,'PEZZI','" & CodCategoria & "',"
                    Q &= "'" & CodGruppo & "'," & Replace(PrezzoAcquisto, ",", ".") & "," & Replace(PrezzoVendita, ",", ".") & ",'" & DB.CorreggiApici(Barcode.Trim) & "'," & Giacenza & ",0,0,1,@code OUTPUT,0,0,1;"
                    Q &= "EXECUTE SP_INSERT_CONTATOREARTICOLI @progid; "
                    DB.Execute(Q)

                    ArticoliInseriti += 1
                ElseIf Not Articolo_Nuovo_InConf Then '' se articolo nuovo crea confezione
                    Q = "DECLARE @code NCHAR(16); DECLARE @utente NCHAR(16); select @utente = codoperatore from operatori where DENOMINAZIONE = 'amministratore'; "
                    Q &= "DECLARE @PROGID INT; SET @progid = (select max(count) + 1 from contatorearticoli); "
                    Q &= "EXECUTE SP_INSERT_ARTICOLI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "',@progid,0,'True',@utente,'" & DB_RETAIL.Azienda & "','" & Now & "','" & DB.CorreggiApici(Denominazione) & "','" & DB.CorreggiApici(Denominazione) & "',"
                    Q &= "'" & CodMarca & "','" & CodFornitore & "','" & DB.CorreggiApici(CodArtFornitore.Trim) & "','',0,0,0," & Replace(Peso, ",", ".") & ",'',0,1,'" & DB.CorreggiApici(UMA) & "','" & DB.CorreggiApici(UMV) & "',0,'CONF','" & CodCategoria & "',"
                    Q &= "'" & CodGruppo & "'," & Replace(PrezzoAcquisto, ",", ".") & "," & Replace(PrezzoVendita, ",", ".") & ",'" & DB.CorreggiApici(Barcode.Trim) & "'," & Giacenza & ",0," & GiacenzaConfezioni & ",1,@code OUTPUT,0,0,1;"
                    Q &= "EXECUTE SP_INSERT_CONTATOREARTICOLI @progid; "
                    DB.Execute(Q)

                    ' The new article code is read back by supplier article code because the @code
                    ' output exists only inside the previous batch. If several articles share that
                    ' supplier code, the first match is used; if none is found, the result is "".
                    CodiceArticolo = CodiceArticoloByCodArtForn(CodArtFornitore.Trim)

                    Q = "DECLARE @codeConfezione NCHAR(16); DECLARE @code NCHAR(16); DECLARE @utente NCHAR(16); select @utente = codoperatore from operatori where DENOMINAZIONE = 'amministratore'; "
                    Q &= "DECLARE @PROGID INT; EXECUTE SP_SELECT_PROGID_CONFEZIONI @progId OUTPUT; "
                    ' The package description is "CONF. <description> DA <count>", and its
                    ' supplier code gets the suffix "CONF.". Package prices are the unit price
                    ' times the count: 2,50 × 6 gives 15.
                    Q &= "EXECUTE SP_INSERT_CONFEZIONI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "',@progId,'CONF. " & DB.CorreggiApici(Denominazione) & " DA " & ArticoliInConfezione & "',"
                    Q &= "'" & DB.CorreggiApici(CodArtFornitore.Trim) & "CONF.',0,0,0,0,0,0,0,0,'" & CodFornitore & "',"
                    Q &= "0,0," & ArticoliInConfezione & ",'" & DB.CorreggiApici(BarcodeConfezioni.Trim) & "'," & GiacenzaConfezioni & "," & Replace(CDbl(PrezzoAcquisto) * CDbl(ArticoliInConfezione), ",", ".") & "," & Replace(CDbl(PrezzoVendita) * CDbl(ArticoliInConfezione), ",", ".") & ",0,1,@codeConfezione OUTPUT; "
                    Q &= "EXECUTE SP_INSERT_CONTATORECONFEZIONI @progId; "
                    ' Links the article to the package created in this same batch through
                    ' @codeConfezione, then writes the package's opening stock history.
                    Q &= "EXECUTE SP_INSERT_ARTICOLI_CONFEZIONI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & CodiceArticolo & "',@codeConfezione,'" & Now & "'; "
                    Q &= "EXECUTE SP_REV_GIACENZE_PRODOTTI_STORICO_INSERT '" & DB_RETAIL.Radice & "',@utente,@codeConfezione,1," & GiacenzaConfezioni & ",0,1,'" & Now & "',0,1; "
                    DB.Execute(Q)

                    ArticoliInseriti += 1
                End If
            End If

            ' The UI is pumped before and after the update so the progress bar and counters
            ' repaint during the long loop.
            Application.DoEvents()
            pbProgresso.Value = IDX - RigaInizio
            lblStato.Text = "Importazione in corso"
            lblAzione.Text = "Articoli inseriti " & ArticoliInseriti & " Articoli aggiornati " & ArticoliAggiornati & " Articoli scartati " & ArticoliScartati
            Application.DoEvents()

        Next

        ' The bar is reset only after the loop finishes.
        pbProgresso.Value = 0

        MsgBox("Importazione completata!", MsgBoxStyle.Information)

    End Sub

    ''funzioni di ricerca delle codifiche dei vari dati da importare
    Private Function CodiceCategoria(ByVal Categoria As String, Optional ByVal CodGruppo As String = "") As String
        ' Looks up the category by name with LIKE, so % or _ in the name act as wildcards. When
        ' nothing matches, the category is inserted under CodGruppo and the loop queries again; it
        ' exits only once a row is found, and returns the first row's code. Errors are rethrown to
        ' Importa.
        Try
            Do
                Q = "SELECT CODCATEGORIA FROM CATEGORIE WHERE DENOMINAZIONE LIKE '" & DB.CorreggiApici(Categoria) & "' AND ELIMINATO = 0"
                dtTemp = DB.Query(Q, "0")
                If dtTemp.Rows.Count = 0 Then 'inserisci nuova categoria
                    Q = "EXEC SP_CATEGORIE_INSERT '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & DB.CorreggiApici(Categoria) & "','" & CodGruppo & "',3,0,3,'False'; "
                    DB.Execute(Q)
                Else ''esci
                    Exit Do
                End If
            Loop

            Return dtTemp.Rows(0).Item("CODCATEGORIA")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Same find-or-create loop as for categories. A new brand takes its progressive id from
    ''' SP_SELECT_PROGID_MARCHE and writes the brand counter in the same batch.
    ''' </summary>
    Private Function CodiceMarca(ByVal Marca As String) As String
        Try
            Do
                Q = "SELECT CODMARCA FROM MARCHE WHERE DENOMINAZIONE LIKE '" & DB.CorreggiApici(Marca) & "' AND ELIMINATO = 0"
                dtTemp = DB.Query(Q, "0")
                If dtTemp.Rows.Count = 0 Then 'inserisci nuova marca
                    Q = "DECLARE @PROGID INT; EXEC dbo.SP_SELECT_PROGID_MARCHE @PROGID OUTPUT; "
                    Q &= "EXEC dbo.SP_INSERT_MARCHE '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "',@PROGID,'" & DB.CorreggiApici(Marca) & "','False';"
                    Q &= "EXEC dbo.SP_INSERT_CONTATOREMARCHE @PROGID;"
                    DB.Execute(Q)
                Else ''esci
                    Exit Do
                End If
            Loop

            Return dtTemp.Rows(0).Item("CODMARCA")
        Catch ex As Exception
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Find-or-create by name with LIKE; a new group is inserted with the fixed code argument
    ''' shown, and the loop repeats the select to read back its code.
    ''' </summary>
    Private Function CodiceGruppo(ByVal Gruppo As String) As String
        Try
            Do
                Q = "SELECT CODGRUPPO FROM GRUPPI WHERE DENOMINAZIONE LIKE '" & DB.CorreggiApici(Gruppo) & "' AND ELIMINATO = 0"
                dtTemp = DB.Query(Q, "0")
                If dtTemp.Rows.Count = 0 Then 'inserisci nuovo gruppo
                    Q = "EXEC dbo.SP_GRUPPI_INSERT '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "','" & DB.CorreggiApici(Gruppo) & "','1SR99A011'"
                    DB.Execute(Q)
                Else ''esci
                    Exit Do
                End If
            Loop

            Return dtTemp.Rows(0).Item("CODGRUPPO")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Find-or-create by name with LIKE. A new supplier gets a progressive id and default
    ''' placeholder values for the other fields, and the counter is written in the same batch.
    ''' </summary>
    Private Function CodiceFornitore(ByVal Fornitore As String) As String
        ''inserisci fornitore
        Try
            Do
                Q = "SELECT CODFORNITORE FROM FORNITORI WHERE DENOMINAZIONE LIKE '" & DB.CorreggiApici(Fornitore) & "' AND ELIMINATO = 0"
                dtTemp = DB.Query(Q, "0")
                If dtTemp.Rows.Count = 0 Then
                    Q = "DECLARE @PROGID INT; EXEC dbo.SP_SELECT_PROGID_FORNITORI @PROGID OUTPUT; "
                    Q &= "EXEC dbo.SP_INSERT_FORNITORI '" & DB_RETAIL.Radice & "','" & DB_RETAIL.Azienda & "',@PROGID,'','',' ','COMUNE GENERICO','','PAGAMENTO GENERICO', "
                    Q &= "'','','',' ',' ','" & DB.CorreggiApici(Fornitore) & "',' " & DB.CorreggiApici(Fornitore) & "',' ',' ',' ','','','False','1ER99A011',@PROGID;"
                    Q &= "EXEC dbo.SP_INSERT_CONTATOREFORNITORI @PROGID;"
                    DB.Execute(Q)
                Else
                    Exit Do
                End If
            Loop

            Return dtTemp.Rows(0).Item("CODFORNITORE")
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns the first undeleted article linked to the supplier article code, or "" when there is
    ''' none.
    ''' </summary>
    Private Function CodiceArticoloByCodArtForn(ByVal CodArtFornitore As String) As String
        Try
            Q = "SELECT CODARTICOLO FROM ARTICOLI_FORNITORI WHERE CODARTFORNITORE = '" & DB.CorreggiApici(CodArtFornitore) & "' AND ELIMINATO = 0 "
            dtTemp = DB.Query(Q, "0")
            If dtTemp.Rows.Count > 0 Then
                Return dtTemp.Rows(0).Item("CODARTICOLO")
            Else
                Return ""
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''funzione di controllo della versione
    Private Function GetVersion() As String

        ' Builds major.minor.build from the file version of the running assembly, for example
        ' 2.1.0, which the load handler shows in the window title.
        Dim version As String = String.Empty
        Dim versionInfo As System.Diagnostics.FileVersionInfo
        versionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)

        version = versionInfo.FileMajorPart & "." & versionInfo.FileMinorPart & "." & versionInfo.FileBuildPart

        Return version
    End Function
End Class
