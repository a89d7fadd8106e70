' Stand-in for Infragistics.Win.UltraWinGrid (Infragistics NetAdvantage UltraWinGrid): the data grid of
' frmItem and frmLocation, drawn by a Windows Forms DataGridView. It shows the first table of its data
' source, keeps column settings while the columns stay the same, and raises InitializeLayout,
' InitializeRow and AfterCellUpdate. Style settings of the designer files are accepted and kept only.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win

Namespace Infragistics.Win.UltraWinGrid

#Region " Enums "

    ''' <summary>How columns fill the grid width (accepted, not used).</summary>
    Public Enum AutoFitStyle
        ResizeAllColumns
        ExtendLastColumn
    End Enum

    ''' <summary>Whether the user may add rows.</summary>
    Public Enum AllowAddNew
        No
        Yes
    End Enum

    ''' <summary>What a click on a cell does (accepted, not used).</summary>
    Public Enum CellClickAction
        EditAndSelectText
    End Enum

    ''' <summary>What a click on a header does (headers always sort here).</summary>
    Public Enum HeaderClickAction
        SortMulti
    End Enum

    ''' <summary>Scroll range (accepted, not used).</summary>
    Public Enum ScrollBounds
        ScrollToFill
    End Enum

    ''' <summary>Scroll behaviour (accepted, not used).</summary>
    Public Enum ScrollStyle
        Immediate
    End Enum

    ''' <summary>Band view style (accepted, not used).</summary>
    Public Enum ViewStyleBand
        OutlookGroupBy
    End Enum

    ''' <summary>Actions for UltraGrid.PerformAction.</summary>
    Public Enum UltraGridAction
        CommitRow
    End Enum

#End Region

#Region " UltraGrid "

    ''' <summary>
    ''' A grid showing a DataTable (or the first table of a DataSet). The rows are copied into an unbound
    ''' DataGridView (Mono's bound DataGridView fails on its add row); each grid row keeps its DataRow, and a
    ''' cell edit is written into that DataRow (a new DataRow for the add row) when the cell is left.
    ''' </summary>
    Public Class UltraGrid
        Inherits Control
        Implements ISupportInitialize

        Private WithEvents m_dgvGrid As DataGridView
        Private m_objDataSource As Object
        Private m_dtTable As DataTable
        Private m_objLayout As UltraGridLayout
        Private m_lstPendingEdits As New List(Of Point)

        ''' <summary>Raised after data is bound, before the rows are initialised.</summary>
        Public Event InitializeLayout As EventHandler(Of InitializeLayoutEventArgs)
        ''' <summary>Raised for each row when data is bound.</summary>
        Public Event InitializeRow As EventHandler(Of InitializeRowEventArgs)
        ''' <summary>Raised after the user or the code changes a cell value.</summary>
        Public Event AfterCellUpdate As EventHandler(Of CellEventArgs)

        Public Sub New()
            m_dgvGrid = New DataGridView()
            m_dgvGrid.Dock = DockStyle.Fill
            m_dgvGrid.AllowUserToAddRows = False
            m_dgvGrid.AllowUserToDeleteRows = False
            m_dgvGrid.EnableHeadersVisualStyles = False
            m_dgvGrid.BackgroundColor = SystemColors.Window
            m_objLayout = New UltraGridLayout(Me)
            Controls.Add(m_dgvGrid)
        End Sub

#Region " Public members "

        ''' <summary>
        ''' The bound DataTable or DataSet, as it was set. Binding again to data with the same columns keeps
        ''' the columns' settings (Hidden, Width, Caption, ValueList).
        ''' </summary>
        Public Property DataSource() As Object
            Get
                Return m_objDataSource
            End Get
            Set(ByVal value As Object)
                m_objDataSource = value
                m_dtTable = TryCast(value, DataTable)
                If m_dtTable Is Nothing AndAlso TypeOf value Is DataSet AndAlso CType(value, DataSet).Tables.Count > 0 Then
                    m_dtTable = CType(value, DataSet).Tables(0)
                End If
                m_objLayout.Bands(0).Bind(m_dtTable)
                m_dgvGrid.Rows.Clear()
                m_dgvGrid.Columns.Clear()
                For Each objColumn As UltraGridColumn In m_objLayout.Bands(0).m_lstColumns
                    m_dgvGrid.Columns.Add(objColumn.CreateGridColumn())
                Next
                If m_dtTable IsNot Nothing Then
                    For Each drvRow As DataRowView In m_dtTable.DefaultView
                        m_dgvGrid.Rows(m_dgvGrid.Rows.Add(drvRow.Row.ItemArray)).Tag = drvRow.Row
                    Next
                End If
                RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs(m_objLayout))
                For Each objRow As UltraGridRow In DataRows()
                    RaiseEvent InitializeRow(Me, New InitializeRowEventArgs(objRow))
                Next
            End Set
        End Property

        ''' <summary>Layout: bands, columns and the (mostly style) settings.</summary>
        Public ReadOnly Property DisplayLayout() As UltraGridLayout
            Get
                Return m_objLayout
            End Get
        End Property

        ''' <summary>The row of the current cell, or Nothing (also on the empty add row).</summary>
        Public ReadOnly Property ActiveRow() As UltraGridRow
            Get
                If m_dgvGrid.CurrentRow Is Nothing OrElse m_dgvGrid.CurrentRow.Tag Is Nothing Then Return Nothing
                Return New UltraGridRow(Me, m_dgvGrid.CurrentRow)
            End Get
        End Property

        ''' <summary>The selected rows.</summary>
        Public ReadOnly Property Selected() As SelectedItems
            Get
                Return New SelectedItems(m_dgvGrid)
            End Get
        End Property

        ''' <summary>The data rows (the add row not counted).</summary>
        Public ReadOnly Property Rows() As RowsCollection
            Get
                Return New RowsCollection(Me)
            End Get
        End Property

        ''' <summary>Performs a grid action; CommitRow ends the cell edit, which writes it into the DataTable.</summary>
        Public Sub PerformAction(ByVal enmAction As UltraGridAction)
            If enmAction = UltraGridAction.CommitRow Then UpdateData()
        End Sub

        ''' <summary>Ends the cell edit, which writes it into the DataTable.</summary>
        Public Sub UpdateData()
            m_dgvGrid.EndEdit()
            StorePendingEdits()
        End Sub

#End Region

#Region " Internal "

        Friend ReadOnly Property GridView() As DataGridView
            Get
                Return m_dgvGrid
            End Get
        End Property

        ''' <summary>The rows that hold a DataRow, in display order.</summary>
        Friend Function DataRows() As List(Of UltraGridRow)
            Dim lstRows As New List(Of UltraGridRow)
            For Each dgvRow As DataGridViewRow In m_dgvGrid.Rows
                If dgvRow.Tag IsNot Nothing Then lstRows.Add(New UltraGridRow(Me, dgvRow))
            Next
            Return lstRows
        End Function

        ''' <summary>Writes a value into the cell's DataRow (made and added to the table for the add row) and shows it.</summary>
        Friend Sub StoreValue(ByVal objCell As UltraGridCell, ByVal objValue As Object)
            Dim dgvRow As DataGridViewRow = objCell.Row.GridRow
            If dgvRow.Tag Is Nothing Then
                Dim drNew As DataRow = m_dtTable.NewRow()
                m_dtTable.Rows.Add(drNew)
                dgvRow.Tag = drNew
            End If
            CType(dgvRow.Tag, DataRow)(objCell.Column.Key) = If(objValue, DBNull.Value)
            objCell.GridCell.Value = If(objValue, DBNull.Value)
        End Sub

        ''' <summary>Writes a cell value from code and raises AfterCellUpdate.</summary>
        Friend Sub SetCellValue(ByVal objCell As UltraGridCell, ByVal objValue As Object)
            StoreValue(objCell, objValue)
            RaiseEvent AfterCellUpdate(Me, New CellEventArgs(objCell))
        End Sub

        Friend Sub ApplyHeaderAppearance(ByVal objAppearance As Appearance)
            If Not objAppearance.BackColor.IsEmpty Then m_dgvGrid.ColumnHeadersDefaultCellStyle.BackColor = objAppearance.BackColor
        End Sub

        Private Sub m_dgvGrid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_dgvGrid.CellEndEdit
            ' Mono stores the text of an edit on the add row only after this event, so the edit is
            ' written a moment later (or at once by UpdateData).
            m_lstPendingEdits.Add(New Point(e.ColumnIndex, e.RowIndex))
            BeginInvoke(New MethodInvoker(AddressOf StorePendingEdits))
        End Sub

        ''' <summary>Writes the ended cell edits into the DataTable and raises AfterCellUpdate for each changed value.</summary>
        Private Sub StorePendingEdits()
            Dim lstEdits As New List(Of Point)(m_lstPendingEdits)
            m_lstPendingEdits.Clear()
            For Each ptEdit As Point In lstEdits
                If m_dtTable Is Nothing OrElse ptEdit.Y < 0 OrElse ptEdit.Y >= m_dgvGrid.Rows.Count OrElse ptEdit.X < 0 _
                    OrElse ptEdit.X >= m_dgvGrid.Columns.Count OrElse m_dgvGrid.Rows(ptEdit.Y).IsNewRow Then Continue For
                Dim dgvRow As DataGridViewRow = m_dgvGrid.Rows(ptEdit.Y)
                Dim objCell As UltraGridCell = New UltraGridRow(Me, dgvRow).Cells(ptEdit.X)
                ' A row without a DataRow yet (the add row) has no old value.
                Dim objOld As Object = If(dgvRow.Tag Is Nothing, DBNull.Value, objCell.Value)
                Dim objNew As Object
                Try
                    objNew = ConvertValue(objCell.GridCell.Value, m_dtTable.Columns(objCell.Column.Key).DataType)
                Catch ex As Exception
                    ' Text that does not fit the column type is dropped.
                    objCell.GridCell.Value = objOld
                    Continue For
                End Try
                If Object.Equals(objOld, objNew) Then
                    objCell.GridCell.Value = objOld
                    Continue For
                End If
                StoreValue(objCell, objNew)
                RaiseEvent AfterCellUpdate(Me, New CellEventArgs(objCell))
            Next
        End Sub

        Private Shared Function ConvertValue(ByVal objValue As Object, ByVal typType As Type) As Object
            If objValue Is Nothing OrElse IsDBNull(objValue) OrElse objValue.ToString = "" Then Return DBNull.Value
            If typType.IsInstanceOfType(objValue) Then Return objValue
            If typType Is GetType(Guid) Then Return New Guid(objValue.ToString)
            Return Convert.ChangeType(objValue.ToString, typType)
        End Function

        Private Sub m_dgvGrid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles m_dgvGrid.CellFormatting
            If e.ColumnIndex < 0 OrElse e.RowIndex < 0 Then Return
            Dim vlList As ValueList = m_objLayout.Bands(0).Columns(e.ColumnIndex).ValueList
            If vlList IsNot Nothing Then
                e.Value = vlList.GetText(e.Value)
                e.FormattingApplied = True
            End If
        End Sub

        Private Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Private Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

#End Region

    End Class

#End Region

#Region " Layout, override, group-by box "

    ''' <summary>Layout of a grid: its band and the settings of the designer files.</summary>
    Public Class UltraGridLayout

        Private m_objBand As UltraGridBand
        Private m_objOverride As UltraGridOverride
        Private m_objGroupByBox As New GroupByBox

        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objBand = New UltraGridBand(objGrid)
            m_objOverride = New UltraGridOverride(objGrid)
        End Sub

        ''' <summary>The bands; band 0 holds the columns of the bound table.</summary>
        Public ReadOnly Property Bands(ByVal intIndex As Integer) As UltraGridBand
            Get
                If intIndex <> 0 Then Throw New ApplicationException("The grid has one band only.")
                Return m_objBand
            End Get
        End Property

        ''' <summary>Settings that apply to all rows, cells and headers.</summary>
        Public ReadOnly Property Override() As UltraGridOverride
            Get
                Return m_objOverride
            End Get
        End Property

        ''' <summary>The group-by box (never shown here).</summary>
        Public ReadOnly Property GroupByBox() As GroupByBox
            Get
                Return m_objGroupByBox
            End Get
        End Property

        ''' <summary>Grid appearance (accepted, not drawn).</summary>
        Public Property Appearance() As Appearance
        ''' <summary>Column fitting (accepted, not used).</summary>
        Public Property AutoFitStyle() As AutoFitStyle
        ''' <summary>Border style (accepted, not drawn).</summary>
        Public Property BorderStyle() As UIElementBorderStyle
        ''' <summary>Caption visibility (no caption is shown here).</summary>
        Public Property CaptionVisible() As DefaultableBoolean
        ''' <summary>Accepted, not used.</summary>
        Public Property MaxColScrollRegions() As Integer
        ''' <summary>Accepted, not used.</summary>
        Public Property MaxRowScrollRegions() As Integer
        ''' <summary>Accepted, not used.</summary>
        Public Property ScrollBounds() As ScrollBounds
        ''' <summary>Accepted, not used.</summary>
        Public Property ScrollStyle() As ScrollStyle
        ''' <summary>Accepted, not used.</summary>
        Public Property ViewStyleBand() As ViewStyleBand

    End Class

    ''' <summary>Settings that apply to all rows, cells and headers of the grid.</summary>
    Public Class UltraGridOverride

        Private m_objGrid As UltraGrid
        Private m_objHeaderAppearance As Appearance
        Private m_enmAllowAddNew As AllowAddNew = AllowAddNew.No
        Private m_enmAllowUpdate As DefaultableBoolean
        Private m_enmRowSelectors As DefaultableBoolean

        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objGrid = objGrid
        End Sub

        ''' <summary>Appearance of the column headers; its BackColor colours them.</summary>
        Public Property HeaderAppearance() As Appearance
            Get
                If m_objHeaderAppearance Is Nothing Then
                    m_objHeaderAppearance = New Appearance
                    m_objHeaderAppearance.m_objOnChange = AddressOf m_objGrid.ApplyHeaderAppearance
                End If
                Return m_objHeaderAppearance
            End Get
            Set(ByVal value As Appearance)
                m_objHeaderAppearance = value
                value.m_objOnChange = AddressOf m_objGrid.ApplyHeaderAppearance
                m_objGrid.ApplyHeaderAppearance(value)
            End Set
        End Property

        ''' <summary>Whether the user may add rows (an empty row at the bottom).</summary>
        Public Property AllowAddNew() As AllowAddNew
            Get
                Return m_enmAllowAddNew
            End Get
            Set(ByVal value As AllowAddNew)
                m_enmAllowAddNew = value
                m_objGrid.GridView.AllowUserToAddRows = (value = AllowAddNew.Yes)
            End Set
        End Property

        ''' <summary>Whether the user may edit cells (False makes the grid read-only).</summary>
        Public Property AllowUpdate() As DefaultableBoolean
            Get
                Return m_enmAllowUpdate
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_enmAllowUpdate = value
                m_objGrid.GridView.ReadOnly = (value = DefaultableBoolean.False)
            End Set
        End Property

        ''' <summary>Whether the row selectors (row headers) show.</summary>
        Public Property RowSelectors() As DefaultableBoolean
            Get
                Return m_enmRowSelectors
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_enmRowSelectors = value
                m_objGrid.GridView.RowHeadersVisible = (value <> DefaultableBoolean.False)
            End Set
        End Property

        ''' <summary>Accepted; the user cannot delete rows here.</summary>
        Public Property AllowDelete() As DefaultableBoolean
        ''' <summary>Accepted, not drawn.</summary>
        Public Property ActiveCellAppearance() As Appearance
        ''' <summary>Accepted, not drawn.</summary>
        Public Property ActiveRowAppearance() As Appearance
        ''' <summary>Accepted, not drawn.</summary>
        Public Property BorderStyleCell() As UIElementBorderStyle
        ''' <summary>Accepted, not drawn.</summary>
        Public Property BorderStyleRow() As UIElementBorderStyle
        ''' <summary>Accepted, not drawn.</summary>
        Public Property CardAreaAppearance() As Appearance
        ''' <summary>Accepted, not drawn.</summary>
        Public Property CellAppearance() As Appearance
        ''' <summary>Accepted, not used.</summary>
        Public Property CellClickAction() As CellClickAction
        ''' <summary>Accepted, not used.</summary>
        Public Property CellPadding() As Integer
        ''' <summary>Accepted, not drawn.</summary>
        Public Property GroupByRowAppearance() As Appearance
        ''' <summary>Accepted; a header click always sorts.</summary>
        Public Property HeaderClickAction() As HeaderClickAction
        ''' <summary>Accepted, not drawn.</summary>
        Public Property HeaderStyle() As HeaderStyle
        ''' <summary>Accepted, not drawn.</summary>
        Public Property RowAppearance() As Appearance
        ''' <summary>Accepted, not drawn.</summary>
        Public Property TemplateAddRowAppearance() As Appearance

    End Class

    ''' <summary>The group-by box above the grid (never shown here; its settings are accepted).</summary>
    Public Class GroupByBox
        ''' <summary>Accepted, not drawn.</summary>
        Public Property Appearance() As Appearance
        ''' <summary>Accepted, not drawn.</summary>
        Public Property BandLabelAppearance() As Appearance
        ''' <summary>Accepted, not drawn.</summary>
        Public Property BorderStyle() As UIElementBorderStyle
        ''' <summary>Accepted; the box is always hidden.</summary>
        Public Property Hidden() As Boolean
        ''' <summary>Accepted, not drawn.</summary>
        Public Property PromptAppearance() As Appearance
    End Class

#End Region

#Region " Band, column, header "

    ''' <summary>The columns of the bound table.</summary>
    Public Class UltraGridBand

        Private m_objGrid As UltraGrid
        Friend m_lstColumns As New List(Of UltraGridColumn)

        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objGrid = objGrid
        End Sub

        ''' <summary>The column at intIndex (hidden columns counted).</summary>
        Public ReadOnly Property Columns(ByVal intIndex As Integer) As UltraGridColumn
            Get
                Return m_lstColumns(intIndex)
            End Get
        End Property

        ''' <summary>The column named strKey (case-insensitive).</summary>
        Public ReadOnly Property Columns(ByVal strKey As String) As UltraGridColumn
            Get
                For Each objColumn As UltraGridColumn In m_lstColumns
                    If String.Equals(objColumn.Key, strKey, StringComparison.OrdinalIgnoreCase) Then Return objColumn
                Next
                Throw New ApplicationException("Key not found: " & strKey)
            End Get
        End Property

        ''' <summary>Makes the columns for dtTable, keeping the present ones when the names are the same.</summary>
        Friend Sub Bind(ByVal dtTable As DataTable)
            Dim lstKeys As New List(Of String)
            If dtTable IsNot Nothing Then
                For Each dcColumn As DataColumn In dtTable.Columns
                    lstKeys.Add(dcColumn.ColumnName)
                Next
            End If
            Dim blnSame As Boolean = (lstKeys.Count = m_lstColumns.Count)
            For intIndex As Integer = 0 To lstKeys.Count - 1
                If blnSame AndAlso Not String.Equals(lstKeys(intIndex), m_lstColumns(intIndex).Key, StringComparison.OrdinalIgnoreCase) Then blnSame = False
            Next
            If Not blnSame Then
                m_lstColumns.Clear()
                For intIndex As Integer = 0 To lstKeys.Count - 1
                    m_lstColumns.Add(New UltraGridColumn(lstKeys(intIndex), intIndex))
                Next
            End If
        End Sub

    End Class

    ''' <summary>A grid column; its settings outlive a re-binding to the same columns.</summary>
    Public Class UltraGridColumn

        Private m_strKey As String
        Private m_intIndex As Integer
        Private m_blnHidden As Boolean
        Private m_intWidth As Integer = 100
        Private m_objHeader As UltraGridColumnHeader
        Private m_vlValueList As ValueList
        Friend m_dgvColumn As DataGridViewColumn

        Friend Sub New(ByVal strKey As String, ByVal intIndex As Integer)
            m_strKey = strKey
            m_intIndex = intIndex
            m_objHeader = New UltraGridColumnHeader(Me)
        End Sub

        Friend ReadOnly Property Key() As String
            Get
                Return m_strKey
            End Get
        End Property

        Friend ReadOnly Property Index() As Integer
            Get
                Return m_intIndex
            End Get
        End Property

        ''' <summary>Whether the column is hidden.</summary>
        Public Property Hidden() As Boolean
            Get
                Return m_blnHidden
            End Get
            Set(ByVal value As Boolean)
                m_blnHidden = value
                If m_dgvColumn IsNot Nothing Then m_dgvColumn.Visible = Not value
            End Set
        End Property

        ''' <summary>Column width in pixels.</summary>
        Public Property Width() As Integer
            Get
                Return m_intWidth
            End Get
            Set(ByVal value As Integer)
                m_intWidth = value
                If m_dgvColumn IsNot Nothing Then m_dgvColumn.Width = value
            End Set
        End Property

        ''' <summary>The column header (its Caption defaults to the column name).</summary>
        Public ReadOnly Property Header() As UltraGridColumnHeader
            Get
                Return m_objHeader
            End Get
        End Property

        ''' <summary>When set, cells show the list's text for their value (e.g. Yes/No for a bit column).</summary>
        Public Property ValueList() As ValueList
            Get
                Return m_vlValueList
            End Get
            Set(ByVal value As ValueList)
                m_vlValueList = value
                If m_dgvColumn IsNot Nothing AndAlso m_dgvColumn.DataGridView IsNot Nothing Then m_dgvColumn.DataGridView.InvalidateColumn(m_dgvColumn.Index)
            End Set
        End Property

        ''' <summary>Makes the DataGridView column that shows this column.</summary>
        Friend Function CreateGridColumn() As DataGridViewColumn
            m_dgvColumn = New DataGridViewTextBoxColumn()
            m_dgvColumn.Name = m_strKey
            m_dgvColumn.HeaderText = m_objHeader.Caption
            m_dgvColumn.Visible = Not m_blnHidden
            m_dgvColumn.Width = m_intWidth
            m_dgvColumn.SortMode = DataGridViewColumnSortMode.Automatic
            Return m_dgvColumn
        End Function

    End Class

    ''' <summary>The header of a grid column.</summary>
    Public Class UltraGridColumnHeader

        Private m_objColumn As UltraGridColumn
        Private m_strCaption As String

        Friend Sub New(ByVal objColumn As UltraGridColumn)
            m_objColumn = objColumn
            m_strCaption = objColumn.Key
        End Sub

        ''' <summary>Header text; the column name unless set.</summary>
        Public Property Caption() As String
            Get
                Return m_strCaption
            End Get
            Set(ByVal value As String)
                m_strCaption = value
                If m_objColumn.m_dgvColumn IsNot Nothing Then m_objColumn.m_dgvColumn.HeaderText = value
            End Set
        End Property

    End Class

#End Region

#Region " Rows, cells, selection "

    ''' <summary>The data rows of a grid.</summary>
    Public Class RowsCollection

        Private m_objGrid As UltraGrid

        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objGrid = objGrid
        End Sub

        ''' <summary>Number of data rows (the add row not counted).</summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_objGrid.DataRows().Count
            End Get
        End Property

    End Class

    ''' <summary>A grid row.</summary>
    Public Class UltraGridRow

        Private m_objGrid As UltraGrid
        Private m_dgvRow As DataGridViewRow

        Friend Sub New(ByVal objGrid As UltraGrid, ByVal dgvRow As DataGridViewRow)
            m_objGrid = objGrid
            m_dgvRow = dgvRow
        End Sub

        ''' <summary>The cell of the column at intIndex (hidden columns counted).</summary>
        Public ReadOnly Property Cells(ByVal intIndex As Integer) As UltraGridCell
            Get
                Return New UltraGridCell(m_objGrid, Me, m_objGrid.DisplayLayout.Bands(0).Columns(intIndex))
            End Get
        End Property

        ''' <summary>The cell of the column named strKey.</summary>
        Public ReadOnly Property Cells(ByVal strKey As String) As UltraGridCell
            Get
                Return New UltraGridCell(m_objGrid, Me, m_objGrid.DisplayLayout.Bands(0).Columns(strKey))
            End Get
        End Property

        Friend ReadOnly Property GridRow() As DataGridViewRow
            Get
                Return m_dgvRow
            End Get
        End Property

    End Class

    ''' <summary>A grid cell.</summary>
    Public Class UltraGridCell

        Private m_objGrid As UltraGrid
        Private m_objRow As UltraGridRow
        Private m_objColumn As UltraGridColumn

        Friend Sub New(ByVal objGrid As UltraGrid, ByVal objRow As UltraGridRow, ByVal objColumn As UltraGridColumn)
            m_objGrid = objGrid
            m_objRow = objRow
            m_objColumn = objColumn
        End Sub

        ''' <summary>The row of the cell.</summary>
        Public ReadOnly Property Row() As UltraGridRow
            Get
                Return m_objRow
            End Get
        End Property

        ''' <summary>The column of the cell.</summary>
        Public ReadOnly Property Column() As UltraGridColumn
            Get
                Return m_objColumn
            End Get
        End Property

        ''' <summary>The cell value (DBNull for a null field). Setting it raises AfterCellUpdate.</summary>
        Public Property Value() As Object
            Get
                If m_objRow.GridRow.Tag Is Nothing Then Return If(GridCell.Value, DBNull.Value)
                Return CType(m_objRow.GridRow.Tag, DataRow)(m_objColumn.Key)
            End Get
            Set(ByVal value As Object)
                m_objGrid.SetCellValue(Me, value)
            End Set
        End Property

        ''' <summary>Appearance of this cell; its BackColor colours the cell.</summary>
        Public ReadOnly Property Appearance() As Appearance
            Get
                Dim objAppearance As New Appearance
                objAppearance.m_objOnChange = Sub(a) GridCell.Style.BackColor = a.BackColor
                Return objAppearance
            End Get
        End Property

        ''' <summary>Appearance of this cell while it is active or selected; its BackColor colours it then.</summary>
        Public ReadOnly Property ActiveAppearance() As Appearance
            Get
                Dim objAppearance As New Appearance
                objAppearance.m_objOnChange = Sub(a) GridCell.Style.SelectionBackColor = a.BackColor
                Return objAppearance
            End Get
        End Property

        Friend ReadOnly Property GridCell() As DataGridViewCell
            Get
                Return m_objRow.GridRow.Cells(m_objColumn.Index)
            End Get
        End Property

    End Class

    ''' <summary>What is selected in a grid.</summary>
    Public Class SelectedItems

        Private m_dgvGrid As DataGridView

        Friend Sub New(ByVal dgvGrid As DataGridView)
            m_dgvGrid = dgvGrid
        End Sub

        ''' <summary>The selected rows.</summary>
        Public ReadOnly Property Rows() As SelectedRowsCollection
            Get
                Return New SelectedRowsCollection(m_dgvGrid)
            End Get
        End Property

    End Class

    ''' <summary>The selected rows of a grid.</summary>
    Public Class SelectedRowsCollection

        Private m_dgvGrid As DataGridView

        Friend Sub New(ByVal dgvGrid As DataGridView)
            m_dgvGrid = dgvGrid
        End Sub

        ''' <summary>Number of selected rows.</summary>
        Public ReadOnly Property Count() As Integer
            Get
                Return m_dgvGrid.SelectedRows.Count
            End Get
        End Property

    End Class

#End Region

#Region " Event arguments "

    ''' <summary>Arguments of InitializeLayout.</summary>
    Public Class InitializeLayoutEventArgs
        Inherits EventArgs

        Private m_objLayout As UltraGridLayout

        Friend Sub New(ByVal objLayout As UltraGridLayout)
            m_objLayout = objLayout
        End Sub

        ''' <summary>The grid's layout.</summary>
        Public ReadOnly Property Layout() As UltraGridLayout
            Get
                Return m_objLayout
            End Get
        End Property
    End Class

    ''' <summary>Arguments of InitializeRow.</summary>
    Public Class InitializeRowEventArgs
        Inherits EventArgs

        Private m_objRow As UltraGridRow

        Friend Sub New(ByVal objRow As UltraGridRow)
            m_objRow = objRow
        End Sub

        ''' <summary>The row being initialised.</summary>
        Public ReadOnly Property Row() As UltraGridRow
            Get
                Return m_objRow
            End Get
        End Property
    End Class

    ''' <summary>Arguments of AfterCellUpdate.</summary>
    Public Class CellEventArgs
        Inherits EventArgs

        Private m_objCell As UltraGridCell

        Friend Sub New(ByVal objCell As UltraGridCell)
            m_objCell = objCell
        End Sub

        ''' <summary>The updated cell.</summary>
        Public ReadOnly Property Cell() As UltraGridCell
            Get
                Return m_objCell
            End Get
        End Property
    End Class

#End Region

End Namespace
