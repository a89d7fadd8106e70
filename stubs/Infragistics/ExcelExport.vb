' Stand-in for Infragistics.Win.UltraWinGrid.ExcelExport and Infragistics.Documents.Excel (Infragistics
' NetAdvantage grid-to-Excel exporter and its worksheet model): writes the visible columns of an
' UltraGrid into a real .xls workbook through NPOI, raising RowExported after each data row.
Imports System.ComponentModel
Imports System.IO
Imports Infragistics.Documents.Excel
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace Infragistics.Win.UltraWinGrid.ExcelExport

    ''' <summary>Exports a grid to an .xls file.</summary>
    Public Class UltraGridExcelExporter
        Inherits Component

        ''' <summary>Raised after each data row is written to the worksheet.</summary>
        Public Event RowExported As EventHandler(Of RowExportedEventArgs)

        Public Sub New()
        End Sub

        ''' <summary>Creates the exporter inside the form's components container.</summary>
        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>
        ''' Writes the visible columns of objGrid (header row first, then the data rows in display order) to
        ''' strFileName. The file is written after all rows; an IOException (e.g. the file is in use) is not caught.
        ''' </summary>
        Public Sub Export(ByVal objGrid As UltraGrid, ByVal strFileName As String)
            Dim wbBook As New HSSFWorkbook()
            Dim shSheet As ISheet = wbBook.CreateSheet("Sheet1")
            Dim wsSheet As New Worksheet(shSheet)
            Dim styDate As ICellStyle = wbBook.CreateCellStyle()
            styDate.DataFormat = wbBook.CreateDataFormat().GetFormat("yyyy-mm-dd hh:mm")

            Dim lstColumns As New List(Of UltraGridColumn)
            For Each objColumn As UltraGridColumn In objGrid.DisplayLayout.Bands(0).m_lstColumns
                If Not objColumn.Hidden Then lstColumns.Add(objColumn)
            Next

            Dim rowHeader As IRow = shSheet.CreateRow(0)
            For intCol As Integer = 0 To lstColumns.Count - 1
                rowHeader.CreateCell(intCol).SetCellValue(lstColumns(intCol).Header.Caption)
                shSheet.SetColumnWidth(intCol, Math.Min(255, Math.Max(4, lstColumns(intCol).Width \ 7)) * 256)
            Next

            Dim intRowIndex As Integer = 1
            For Each objRow As UltraGridRow In objGrid.DataRows()
                Dim rowSheet As IRow = shSheet.CreateRow(intRowIndex)
                For intCol As Integer = 0 To lstColumns.Count - 1
                    WriteValue(rowSheet.CreateCell(intCol), lstColumns(intCol), objRow.Cells(lstColumns(intCol).Index).Value, styDate)
                Next
                intRowIndex += 1
                RaiseEvent RowExported(Me, New RowExportedEventArgs(objRow, wsSheet, intRowIndex))
            Next

            Dim fsFile As FileStream
            Try
                fsFile = New FileStream(strFileName, FileMode.Create, FileAccess.Write)
            Catch ex As IOException When ex.GetType Is GetType(IOException)
                ' Mono words a sharing violation differently; callers look for the Windows text.
                Throw New IOException("The process cannot access the file '" & strFileName & "' because it is being used by another process.", ex)
            End Try
            Using fsFile
                wbBook.Write(fsFile)
            End Using
        End Sub

        Private Shared Sub WriteValue(ByVal celCell As ICell, ByVal objColumn As UltraGridColumn, ByVal objValue As Object, ByVal styDate As ICellStyle)
            If objValue Is Nothing OrElse IsDBNull(objValue) Then Return
            If objColumn.ValueList IsNot Nothing Then
                celCell.SetCellValue(objColumn.ValueList.GetText(objValue))
            ElseIf TypeOf objValue Is Boolean Then
                celCell.SetCellValue(CBool(objValue))
            ElseIf TypeOf objValue Is DateTime Then
                celCell.SetCellValue(CDate(objValue))
                celCell.CellStyle = styDate
            ElseIf TypeOf objValue Is Byte OrElse TypeOf objValue Is Short OrElse TypeOf objValue Is Integer OrElse TypeOf objValue Is Long _
                OrElse TypeOf objValue Is Single OrElse TypeOf objValue Is Double OrElse TypeOf objValue Is Decimal Then
                celCell.SetCellValue(CDbl(objValue))
            Else
                celCell.SetCellValue(objValue.ToString)
            End If
        End Sub

    End Class

    ''' <summary>Arguments of RowExported.</summary>
    Public Class RowExportedEventArgs
        Inherits EventArgs

        Private m_objGridRow As UltraGridRow
        Private m_wsSheet As Worksheet
        Private m_intCurrentRowIndex As Integer

        Friend Sub New(ByVal objGridRow As UltraGridRow, ByVal wsSheet As Worksheet, ByVal intCurrentRowIndex As Integer)
            m_objGridRow = objGridRow
            m_wsSheet = wsSheet
            m_intCurrentRowIndex = intCurrentRowIndex
        End Sub

        ''' <summary>The grid row just written.</summary>
        Public ReadOnly Property GridRow() As UltraGridRow
            Get
                Return m_objGridRow
            End Get
        End Property

        ''' <summary>The worksheet being written.</summary>
        Public ReadOnly Property CurrentWorksheet() As Worksheet
            Get
                Return m_wsSheet
            End Get
        End Property

        ''' <summary>The worksheet row index that comes next; the row just written is CurrentRowIndex - 1.</summary>
        Public ReadOnly Property CurrentRowIndex() As Integer
            Get
                Return m_intCurrentRowIndex
            End Get
        End Property
    End Class

End Namespace

Namespace Infragistics.Documents.Excel

    ''' <summary>A worksheet of the exported workbook.</summary>
    Public Class Worksheet

        Private m_shSheet As ISheet

        Friend Sub New(ByVal shSheet As ISheet)
            m_shSheet = shSheet
        End Sub

        ''' <summary>The worksheet row at intIndex (0 is the header row).</summary>
        Public ReadOnly Property Rows(ByVal intIndex As Integer) As WorksheetRow
            Get
                Dim rowSheet As IRow = m_shSheet.GetRow(intIndex)
                If rowSheet Is Nothing Then rowSheet = m_shSheet.CreateRow(intIndex)
                Return New WorksheetRow(rowSheet)
            End Get
        End Property

    End Class

    ''' <summary>A worksheet row.</summary>
    Public Class WorksheetRow

        Private m_rowSheet As IRow

        Friend Sub New(ByVal rowSheet As IRow)
            m_rowSheet = rowSheet
        End Sub

        ''' <summary>The cell at column intIndex (counted among the exported, visible columns).</summary>
        Public ReadOnly Property Cells(ByVal intIndex As Integer) As WorksheetCell
            Get
                Dim celCell As ICell = m_rowSheet.GetCell(intIndex)
                If celCell Is Nothing Then celCell = m_rowSheet.CreateCell(intIndex)
                Return New WorksheetCell(celCell)
            End Get
        End Property

    End Class

    ''' <summary>A worksheet cell.</summary>
    Public Class WorksheetCell

        Private m_celCell As ICell

        Friend Sub New(ByVal celCell As ICell)
            m_celCell = celCell
        End Sub

        ''' <summary>Puts a formula into the cell; strFormula begins with "=".</summary>
        Public Sub ApplyFormula(ByVal strFormula As String)
            If strFormula.StartsWith("=") Then strFormula = strFormula.Substring(1)
            m_celCell.SetCellFormula(strFormula)
        End Sub

    End Class

End Namespace
