' Stand-in for GemBox.Spreadsheet, which NuGet does not serve: only the members that frmMain calls.
' LoadXls reads every sheet of a .xls for real through ExcelDataReader; a cell's Value is Nothing
' when the cell is empty or lies past the used range.
Imports System.IO
Imports ExcelDataReader

Public Class ExcelFile
    Public ReadOnly Property Worksheets As New List(Of ExcelWorksheet)

    Public Sub LoadXls(ByVal FileName As String)
        Worksheets.Clear()
        Using Flusso As Stream = File.OpenRead(FileName), Lettore As IExcelDataReader = ExcelReaderFactory.CreateBinaryReader(Flusso)
            Do
                Dim Foglio As New ExcelWorksheet
                For Colonna As Integer = 0 To Lettore.FieldCount - 1
                    Foglio.Columns.Add(New ExcelColumn(Foglio, Colonna))
                Next
                While Lettore.Read()
                    Dim Valori(Lettore.FieldCount - 1) As Object
                    For Colonna As Integer = 0 To Valori.Length - 1
                        Valori(Colonna) = Lettore.GetValue(Colonna)
                    Next
                    Foglio.Rows.Add(New ExcelRow(Valori))
                End While
                Worksheets.Add(Foglio)
            Loop While Lettore.NextResult()
        End Using
    End Sub
End Class

Public Class ExcelWorksheet
    Public ReadOnly Property Rows As New List(Of ExcelRow)
    Public ReadOnly Property Columns As New List(Of ExcelColumn)
End Class

Public Class ExcelRow
    Private ReadOnly Valori() As Object

    Public Sub New(ByVal Valori() As Object)
        Me.Valori = Valori
    End Sub

    Public ReadOnly Property Cells(ByVal Colonna As Integer) As ExcelCell
        Get
            If Colonna >= Valori.Length Then Return New ExcelCell(Nothing)
            Return New ExcelCell(Valori(Colonna))
        End Get
    End Property
End Class

Public Class ExcelColumn
    Private ReadOnly Foglio As ExcelWorksheet
    Private ReadOnly Indice As Integer

    Public Sub New(ByVal Foglio As ExcelWorksheet, ByVal Indice As Integer)
        Me.Foglio = Foglio
        Me.Indice = Indice
    End Sub

    Public ReadOnly Property Cells(ByVal Riga As Integer) As ExcelCell
        Get
            ' A row index past the rows read throws here, unlike GemBox, which gives an empty
            ' cell.
            Return Foglio.Rows(Riga).Cells(Indice)
        End Get
    End Property
End Class

Public Class ExcelCell
    Public ReadOnly Property Value As Object

    Public Sub New(ByVal Value As Object)
        Me.Value = Value
    End Sub
End Class
