' Lists items in a filterable grid, lets the user add, edit, delete and open certificates for
' them, and exports the grid to an Excel file with certificate hyperlinks. On load, the location
' and description combos are filled, each with a blank first entry, and then the grid is filled.
' Each search builds one SQL query from four text filters and the status combo, and stores the
' result in dsDataSet. The grid event handlers style columns and rows as data binds. The
' explorer-bar handler runs commands and reruns the search after any change, and export rebinds
' the grid to dsDataSet while the RowExported handler adds links.
Imports System.Drawing
Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports Infragistics.Win.UltraWinGrid
Imports System.Data.SqlClient
Public Class frmItem

    ''' <summary>
    ''' Holds the result of the latest search. The export command passes it to ExcelExport, so it
    ''' stays Nothing until PopulateGrid has succeeded once.
    ''' </summary>
    Public dsDataSet As DataSet = Nothing
    Public intLocationCode As String = ""

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        PopulateGrid()
    End Sub

    Private Sub frmItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Combos are filled first so that their text is empty and the status index is 0 when the
        ' first search reads them. That search returns every location and description, but only
        ' items not out of service.
        PopulateDropDowns()
        PopulateGrid()
    End Sub

    Private Sub PopulateDropDowns()
        PopulateLocation()
        PopulateDescription()
        Me.cboItemStatus.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Binds cboDescription to the table from clsDBDescription, with an extra row (new Guid key,
    ''' empty text) inserted first. The ascending sort keeps that empty entry at the top, so the
    ''' user can clear the filter.
    ''' </summary>
    Private Sub PopulateDescription()

        Dim dtDescription As DataTable
        Dim drowDescription As DataRow

        dtDescription = clsDBDescription.GetDataTable
        drowDescription = dtDescription.NewRow
        drowDescription(0) = Guid.NewGuid
        drowDescription(1) = ""

        dtDescription.Rows.InsertAt(drowDescription, 0)
        dtDescription.DefaultView.Sort = "DescriptionDescription ASC"
        cboDescription.DataSource = dtDescription.DefaultView
        cboDescription.DisplayMember = "DescriptionDescription"
        cboDescription.ValueMember = "DescriptionID"
        ' With nothing selected the combo text is empty, which PopulateGrid turns into a match-all
        ' filter.
        cboDescription.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Same pattern as PopulateDescription, applied to locations and keyed by LocationID.
    ''' </summary>
    Private Sub PopulateLocation()

        Dim dtLocation As DataTable
        Dim drowLocation As DataRow
        dtLocation = clsDBLocation.GetDataTable
        drowLocation = dtLocation.NewRow
        drowLocation(0) = Guid.NewGuid
        drowLocation(1) = ""

        dtLocation.Rows.InsertAt(drowLocation, 0)
        dtLocation.DefaultView.Sort = "LocationDescription ASC"
        cboLocation.DataSource = dtLocation.DefaultView
        cboLocation.DisplayMember = "LocationDescription"
        cboLocation.ValueMember = "LocationID"
        cboLocation.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Binds the combo straight to a query result, without the blank row that PopulateDescription
    ''' adds.
    ''' </summary>
    Private Sub DescriptionCombo()

        Dim dsDescription As DataSet = Nothing
        Dim sqlDescription As String
        Dim dt As DataTable

        sqlDescription = "SELECT DescriptionID, DescriptionDescription FROM Description ORDER BY DescriptionDescription"
        dsDescription = ReturnDataset(sqlDescription, "Description")
        dt = dsDescription.Tables(0)
        cboDescription.DataSource = dt
        cboDescription.DisplayMember = "DescriptionDescription"
        cboDescription.ValueMember = "DescriptionID"
        cboDescription.SelectedIndex = -1

    End Sub

    ''' <summary>
    ''' Keys locations by LocationCode rather than by LocationID as PopulateLocation does.
    ''' </summary>
    Private Sub LocationCombo()

        Dim dsLocation As DataSet = Nothing
        Dim sqlLocation As String
        Dim dt As DataTable

        sqlLocation = "SELECT LocationDescription, LocationCode FROM Location ORDER BY LocationDescription"
        dsLocation = ReturnDataset(sqlLocation, "Location")
        dt = dsLocation.Tables(0)
        cboLocation.DataSource = dt
        cboLocation.DisplayMember = "LocationDescription"
        cboLocation.ValueMember = "LocationCode"
        cboLocation.SelectedIndex = -1

    End Sub

    Private Sub PopulateGrid()
        Try
            Dim strBarcode, strLocation, strSQL, strDescription As String
            strBarcode = Trim(txtBarcode.Text)
            strLocation = Trim(cboLocation.Text)
            strDescription = Trim(cboDescription.Text)
            Dim strSerialNo As String
            strSerialNo = Trim(txtSerialNo.Text)

            ' Each filter becomes a prefix LIKE on an N literal, with single quotes doubled so
            ' they stay inside the literal. For example, location text ab gives LIKE N'ab%', and
            ' empty text gives LIKE N'%', which matches any non-null value. The blank [ ] column
            ' is the colour swatch filled in by dgItem_InitializeRow, and the last parenthesis is
            ' left open for the status condition.
            strSQL = "SELECT Item.ItemID, Item.ItemLastTagged as LastTaggedDescription, '' as [ ], Item.ItemBarcode as Barcode, " & _
                     "Location.LocationDescription as [Location], Description.DescriptionDescription as Description, " & _
                     "Item.ItemLastScanned as DateScanned, Item.ItemisRepaired as InRepair, Item.ItemisOutOfService as OutofService," & _
                     "Item.ItemInitials as Initials,Item.ItemSize, Item.ItemLength, Item.ItemNoOfLegs, " & _
                     "Item.ItemWWL as [ItemWLL], Item.ItemSerialNo, Item.ItemCertificateNo, Item.ItemCertFileName " & _
                     "FROM Item INNER JOIN Location ON Item.ItemLocationID = Location.LocationID " & _
                     "INNER JOIN Description ON Description.DescriptionID = Item.ItemDescriptionID " & _
                     "WHERE (Location.LocationDescription LIKE N'" & Replace(strLocation, "'", "''") & "%') " & _
                     "AND (Description.DescriptionDescription LIKE N'" & Replace(strDescription, "'", "''") & "%') " & _
                     "AND (Item.ItemSerialNo LIKE N'" & Replace(strSerialNo, "'", "''") & "%') " & _
                     "AND (Item.ItemBarcode LIKE N'" & Replace(strBarcode, "'", "''") & "%'"


            ' Index 0 keeps only in-service items and index 1 only out-of-service ones; any other
            ' index adds no status condition.
            If cboItemStatus.SelectedIndex = 0 Then
                strSQL = strSQL & " AND ItemisOutOfService = 0"
            ElseIf cboItemStatus.SelectedIndex = 1 Then
                strSQL = strSQL & " AND ItemisOutOfService = 1"
            End If
            ' Closes the barcode parenthesis opened in the query, so the status condition sits
            ' inside that group.
            strSQL = strSQL & ")"

            dsDataSet = ReturnDataset(strSQL, "Items")

            dgItem.DataSource = dsDataSet.Tables(0)

            ' Columns are found by the aliases in the query. ItemID stays bound while hidden
            ' because the edit, remove and certificate commands read it.
            dgItem.DisplayLayout.Bands(0).Columns("ItemID").Hidden = True
            dgItem.DisplayLayout.Bands(0).Columns("LastTaggedDescription").Hidden = True
            dgItem.DisplayLayout.Bands(0).Columns("ItemCertFileName").Hidden = True
            ' Index 2 is the blank [ ] column, narrowed to a swatch.
            dgItem.DisplayLayout.Bands(0).Columns(2).Width = 30
            dgItem.DisplayLayout.Override.HeaderAppearance.BackColor = Color.LightYellow


        Catch ex As Exception
            ' On any failure, including a SQL error, the grid keeps its previous data.
            MessageBox.Show("Error Populating Grid")
        End Try

    End Sub

    ''' <summary>
    ''' Rebinds the grid to the given DataSet and writes it to the file. During Export,
    ''' UltraGridExcelExporter1_RowExported adds certificate links row by row.
    ''' </summary>
    Public Sub ExcelExport(ByVal strExportPathAndFileName As String, ByVal dsExport As DataSet)
        Try
            dgItem.DataSource = dsExport
            Me.UltraGridExcelExporter1.Export(dgItem, strExportPathAndFileName)
            MessageBox.Show("Exported sucessfully!")
        Catch ex As System.IO.IOException
            ' Only the locked-file case gets its own message, and the check depends on the wording
            ' of the IO exception message.
            If ex.Message.Contains("it is being used by another process.") Then
                MessageBox.Show("Unable to replace file. Please close Excel file then try again.", "Information")
                ' A fresh exporter is used for the next attempt. Because the field is declared for
                ' Handles, the RowExported handler moves to the new instance.
                Me.UltraGridExcelExporter1 = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
            Else
                MsgBox("ExcelExportFailed : " & ex.Message)
            End If
        Catch ex As Exception
            MsgBox("ExcelExportFailed : " & ex.Message)
            Me.UltraGridExcelExporter1 = New Infragistics.Win.UltraWinGrid.ExcelExport.UltraGridExcelExporter
        End Try
    End Sub

    Private Sub dgItem_InitializeRow(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeRowEventArgs) Handles dgItem.InitializeRow

        ' Cell 1 is LastTaggedDescription, read as a colour name. Cell 2 is the swatch column,
        ' coloured in both its normal and active states so that selecting the row keeps the
        ' colour.
        Dim strColor As String = CStr(e.Row.Cells(1).Value)

        e.Row.Cells(2).Appearance.BackColor = Color.FromName(strColor)
        e.Row.Cells(2).ActiveAppearance.BackColor = Color.FromName(strColor)

    End Sub

    Private Sub dgItem_InitializeLayout(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.InitializeLayoutEventArgs) Handles dgItem.InitializeLayout

        ' Maps True and False to Yes and No in the two boolean columns.
        Dim vlYesNo As Infragistics.Win.ValueList = New Infragistics.Win.ValueList

        vlYesNo.ValueListItems.Add(True, "Yes")
        vlYesNo.ValueListItems.Add(False, "No")
        e.Layout.Bands(0).Columns("InRepair").ValueList = vlYesNo
        e.Layout.Bands(0).Columns("OutofService").ValueList = vlYesNo

    End Sub

    Private Sub UltraGridExcelExporter1_RowExported(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.ExcelExport.RowExportedEventArgs) Handles UltraGridExcelExporter1.RowExported

        ' Index 0 is skipped, and the row just written is taken as CurrentRowIndex - 1. With
        ' ItemID, LastTaggedDescription and ItemCertFileName left out, the visible columns run
        ' from [ ] at 0 to ItemCertificateNo at 13, so the link goes into that cell.
        If e.CurrentRowIndex > 0 Then
            Dim cell As UltraGridCell = e.GridRow.Cells("ItemCertificateNo")
            Dim filename As String = e.GridRow.Cells("ItemCertFileName").Value & ""

            If Not filename.Trim = "" Then
                e.CurrentWorksheet.Rows(e.CurrentRowIndex - 1).Cells(13).ApplyFormula("=HYPERLINK(""" & g_strCertDirectory & "\" & filename & """,""" & cell.Value.ToString & """)")
            End If
        End If

    End Sub

    Private Sub UltraExplorerBar1_ItemClick(ByVal sender As System.Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles UltraExplorerBar1.ItemClick

        Try
            ' Keys must match exactly; an item whose key matches no case does nothing.
            Select Case e.Item.Key
                Case "Add"
                    ' Passing Nothing opens the dialog for a new item. Rerunning the search
                    ' afterwards refreshes the grid with the current filters.
                    Dim frm As New frmAddEditItem(Nothing)
                    frm.ShowDialog()
                    btnSearch_Click(Nothing, Nothing)
                Case "Edit"
                    ' Needs an active row and at most one selected row. The hidden ItemID cell is
                    ' read as a Guid for the dialog.
                    If Not Me.dgItem.ActiveRow Is Nothing AndAlso Me.dgItem.Selected.Rows.Count <= 1 Then
                        Dim guidItemID As Guid = Me.dgItem.ActiveRow.Cells("ItemID").Value
                        Dim frm As New frmAddEditItem(guidItemID)
                        frm.ShowDialog()
                        btnSearch_Click(Nothing, Nothing)
                    Else
                        MessageBox.Show("Please choose a record!")
                    End If
                Case "Remove"
                    If Not Me.dgItem.ActiveRow Is Nothing AndAlso Me.dgItem.Selected.Rows.Count <= 1 Then
                        If MessageBox.Show("Are you sure you want to delete this record?", "Confirm...", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                            ' Deletes by the active row's hidden ItemID, then reruns the search so
                            ' the removed row disappears.
                            Dim guidItemID As Guid = Me.dgItem.ActiveRow.Cells("ItemID").Value
                            clsDBItem.Delete(guidItemID)
                            btnSearch_Click(Nothing, Nothing)
                        End If
                    Else
                        MessageBox.Show("Please choose a record!")
                    End If
                Case "View Cert"
                    If Not Me.dgItem.ActiveRow Is Nothing AndAlso Me.dgItem.Selected.Rows.Count <= 1 Then
                        ' Appending "" turns a null file name into an empty string.
                        Dim strFileName As String = Me.dgItem.ActiveRow.Cells("ItemCertFileName").Value & ""
                        ' The name is joined to g_strCertDirectory with a backslash. An empty name
                        ' yields the directory path itself, which File.Exists does not report as a
                        ' file.
                        If System.IO.File.Exists(g_strCertDirectory & "\" & strFileName) Then
                            OpenWithDesktop(g_strCertDirectory & "\" & strFileName)
                        Else
                            MessageBox.Show("Cert photo not found!")
                        End If
                    Else
                        MessageBox.Show("Please choose a record!")
                    End If
                Case "Export Report"
                    ' Export writes dsDataSet, the last search result, so a grid with rows means a
                    ' search has filled it.
                    If Me.dgItem.Rows.Count > 0 Then
                        Me.SaveFileDialog1.Filter = "xls files (*.xls)|*.xls|All files (*.*)|*.*"
                        Me.SaveFileDialog1.FilterIndex = 1
                        Me.SaveFileDialog1.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
                        Me.SaveFileDialog1.RestoreDirectory = True
                        ' The default name is year-month with no zero padding, so month 3 gives a
                        ' name ending in -3.xls.
                        Me.SaveFileDialog1.FileName = System.DateTime.Now.Year.ToString & "-" & System.DateTime.Now.Month.ToString & ".xls"
                        If Me.SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Dim strExportPathAndFileName As String = Me.SaveFileDialog1.FileName
                            ExcelExport(strExportPathAndFileName, dsDataSet)
                        End If
                    Else
                        MessageBox.Show("There is no record on the grid view. Please do Search function first.", "Information")
                    End If
                Case "Exit"
                    Me.Close()
            End Select
        Catch ex As Exception
            ' Any exception from a command ends here, for example a failing delete or a non-Guid
            ' ItemID.
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub
End Class
