Imports System.Data.SqlClient
Imports System.Drawing
Imports System.Windows.Forms
Imports Infragistics.Win.UltraWinGrid
Imports NPOI.HSSF.UserModel

''' <summary>
''' The register's forms, driven as a user drives them, against the SQL Server stand-in.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test here starts with
    ''' g_strConnectionString read afresh from the TestSQLConnectionString app setting by
    ''' UseStandIn.
    ''' </summary>
    Public Sub New()
        UseStandIn()
    End Sub

    <Fact>
    Public Sub LocationsAreAddedEditedAndDeleted()
        ' The "N" format gives 32 hex digits with no hyphens, so the name is unique to this run
        ' and a lookup by description can only match rows this test made, even if the database
        ' keeps rows from earlier runs.
        Dim strName As String = "Yard " & Guid.NewGuid().ToString("N")
        Using frm As New frmLocation
            ' ShowForm shows the form and pumps messages once, so the Load handler has filled the
            ' grid and controls before the test touches them.
            ShowForm(frm)
            ' A whitespace-only name is tried first; a later lookup asserts that no row with an
            ' empty description was stored.
            frm.txtLocation.Text = "   "
            frm.btnSave.PerformClick()
            frm.txtLocation.Text = strName
            frm.btnSave.PerformClick()
            ' A successful save is expected to clear the text box and to store exactly one row
            ' under the new name.
            Assert.Equal("", frm.txtLocation.Text)
            Assert.Single(clsDBLocation.GetDataTable(New SqlParameter("@LocationDescription", strName)).Rows)
            Assert.Empty(clsDBLocation.GetDataTable(New SqlParameter("@LocationDescription", "")).Rows)

            ' An edit in the grid is saved with a new ModifiedUTCTime.
            SelectGridRow(frm.dgView, "Location Description", strName)
            ' The hidden LocationID key is kept so the row can still be found after its
            ' description is renamed.
            Dim guidID As Guid = CType(frm.dgView.ActiveRow.Cells("LocationID").Value, Guid)
            Dim dtBefore As Date = CDate(clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidID))("ModifiedUTCTime"))
            ' The pause lets the clock move on, so the strict greater-than check below cannot fail
            ' because both saves fell in the same clock tick.
            Threading.Thread.Sleep(20)
            ' No save button is clicked: setting the cell is expected to write to the database at
            ' once, since the next line reads straight from the table.
            frm.dgView.ActiveRow.Cells("Location Description").Value = strName & " B"
            Dim drSaved As DataRow = clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidID))
            Assert.Equal(strName & " B", drSaved("LocationDescription"))
            Assert.True(CDate(drSaved("ModifiedUTCTime")) > dtBefore)

            ' A location typed into the grid's add row is saved as a new row.
            Dim dgvGrid As DataGridView = frm.dgView.Controls.OfType(Of DataGridView)().First()
            ' NewRowIndex is the blank row at the foot of the grid; making its cell current and
            ' calling BeginEdit(True) opens the editor with its text selected.
            dgvGrid.CurrentCell = dgvGrid.Rows(dgvGrid.NewRowIndex).Cells("Location Description")
            dgvGrid.BeginEdit(True)
            dgvGrid.EditingControl.Text = strName & " C"
            ' This marks the cell as changed, as typing would, so the grid treats the text as an
            ' edit to commit when EndEdit runs.
            dgvGrid.NotifyCurrentCellDirty(True)
            ' The commit is run under AnswerMessageBoxes so any box it raises is caught and
            ' listed; the empty list shows none appeared. WaitFor polls for up to 3 seconds
            ' because the row may be written only after later messages are pumped.
            Assert.Empty(AnswerMessageBoxes(Sub()
                                                dgvGrid.EndEdit()
                                                WaitFor(Function() clsDBLocation.GetDataRow(New SqlParameter("@LocationDescription", strName & " C")) IsNot Nothing, 3)
                                            End Sub))
            ' This is checked again because WaitFor returns quietly when its time runs out.
            Assert.NotNull(clsDBLocation.GetDataRow(New SqlParameter("@LocationDescription", strName & " C")))

            SelectGridRow(frm.dgView, "Location Description", strName & " B")
            ' Answering Yes confirms the delete; the single expected text shows the confirmation
            ' is the only box shown.
            Dim lstTexts As List(Of String) = AnswerMessageBoxes(Sub() frm.btnDelete.PerformClick(), DialogResult.Yes)
            Assert.Equal({"Are you sure you want to delete this record?"}, lstTexts)
            ' The row is looked up by ID because its description was changed to the " B" name.
            Assert.Null(clsDBLocation.GetDataRow(New SqlParameter("@LocationID", guidID)))
        End Using
    End Sub

    <Fact>
    Public Sub DescriptionsAreAddedEditedAndDeleted()
        Dim strTag As String = Guid.NewGuid().ToString("N")
        Using frm As New frmDescription
            ShowForm(frm)
            ' The blank entry comes last, so it is rejected after the two valid saves have gone
            ' through.
            For Each strText As String In {"Shackle " & strTag, "Chain " & strTag, "  "}
                frm.txtDescription.Text = strText
                frm.btnSave.PerformClick()
            Next
            Dim dtAll As DataTable = clsDBDescription.GetDataTable()
            ' DataTable.Select takes a filter expression; "LIKE '%tag'" matches descriptions
            ' ending in the tag, and a count of 2 shows both were saved exactly once.
            Assert.Equal(2, dtAll.Select("DescriptionDescription LIKE '%" & strTag & "'").Length)
            Assert.Empty(dtAll.Select("DescriptionDescription = ''"))

            SelectGridRow(frm.dgView, "Description", "Chain " & strTag)
            ' As in the location grid, editing the cell is expected to save at once, with no
            ' button press.
            frm.dgView.ActiveRow.Cells("Description").Value = "Chain 10mm " & strTag
            Assert.Single(clsDBDescription.GetDataTable(New SqlParameter("@DescriptionDescription", "Chain 10mm " & strTag)).Rows)

            ' Answering No keeps the record; Yes deletes it.
            SelectGridRow(frm.dgView, "Description", "Shackle " & strTag)
            ' Answering No must leave the record in the table; the same click answered Yes then
            ' removes it.
            AnswerMessageBoxes(Sub() frm.btnDelete.PerformClick(), DialogResult.No)
            Assert.Single(clsDBDescription.GetDataTable(New SqlParameter("@DescriptionDescription", "Shackle " & strTag)).Rows)
            AnswerMessageBoxes(Sub() frm.btnDelete.PerformClick(), DialogResult.Yes)
            Assert.Empty(clsDBDescription.GetDataTable(New SqlParameter("@DescriptionDescription", "Shackle " & strTag)).Rows)
        End Using

        ' The item dialog's description list offers what the table holds.
        Using frm As New frmAddEditItem(Nothing)
            ShowForm(frm)
            ' The combo's items are DataRowView rows, so the DescriptionDescription column is read
            ' from each; the rename and the delete above must both show in the list.
            Dim lstOffered As List(Of String) = frm.cboDescription.Items.Cast(Of DataRowView).Select(Function(drv) CStr(drv("DescriptionDescription"))).ToList()
            Assert.Contains("Chain 10mm " & strTag, lstOffered)
            Assert.DoesNotContain("Shackle " & strTag, lstOffered)
        End Using
    End Sub

    <Fact>
    Public Sub ItemDialogChecksThenSavesAnItem()
        Dim strTag As String = Guid.NewGuid().ToString("N")
        Dim strBarcode As String = "BC-" & strTag
        ' Both rows are inserted straight into the tables so the dialog's combos have a uniquely
        ' named entry to pick.
        clsDBLocation.Insert("Loc " & strTag, Date.UtcNow)
        clsDBDescription.Insert("Desc " & strTag, Date.UtcNow)
        Using frm As New frmAddEditItem(Nothing)
            ShowForm(frm)
            Dim lstTexts As New List(Of String)
            ' Five save attempts are made while the form is filled in step by step. Each of the
            ' first four stops at the next missing field in turn: barcode, location, description,
            ' last tagged.
            lstTexts.AddRange(AnswerMessageBoxes(Sub() ClickButton(frm, "Save")))
            frm.txtBarcode.Text = strBarcode
            lstTexts.AddRange(AnswerMessageBoxes(Sub() ClickButton(frm, "Save")))
            ' FindStringExact returns the index of the item whose text matches exactly, or -1 when
            ' none does.
            frm.cboLocation.SelectedIndex = frm.cboLocation.FindStringExact("Loc " & strTag)
            lstTexts.AddRange(AnswerMessageBoxes(Sub() ClickButton(frm, "Save")))
            frm.cboDescription.SelectedIndex = frm.cboDescription.FindStringExact("Desc " & strTag)
            ' The selection is cleared explicitly, so the fourth save meets the last-tagged check
            ' even if the dialog preselects a value.
            frm.cboLastTagged.SelectedIndex = -1
            lstTexts.AddRange(AnswerMessageBoxes(Sub() ClickButton(frm, "Save")))
            frm.cboLastTagged.SelectedIndex = frm.cboLastTagged.FindStringExact("Green")
            frm.txtCertificateNo.Text = "C12"
            frm.ckbRepair.Checked = True
            lstTexts.AddRange(AnswerMessageBoxes(Sub() ClickButton(frm, "Save")))

            ' xUnit compares the array and the list element by element, so both the order of the
            ' checks and their exact texts are asserted.
            Assert.Equal({"Please Enter a Barcode.", "Please Select Location.", "Please Select Description.", "Please Select when Last Tagged.", "Saved successfully!"}, lstTexts)
            ' Add mode clears the dialog for the next item.
            Assert.Equal("", frm.txtBarcode.Text)
        End Using

        Dim drItem As DataRow = clsDBItem.GetDataRow(New SqlParameter("@ItemBarcode", strBarcode))
        Assert.Equal("Green", drItem("ItemLastTagged"))
        Assert.Equal("C12", drItem("ItemCertificateNo"))
        Assert.Equal(True, drItem("ItemisRepaired"))
        ' The location is stored by its ID, which must match the ID of the row behind the chosen
        ' combo entry.
        Assert.Equal(clsDBLocation.GetDataRow(New SqlParameter("@LocationDescription", "Loc " & strTag))("LocationID"), drItem("ItemLocationID"))

        ' An item stored without a barcode takes the one entered when it is edited.
        Dim guidBlank As Guid = clsDBItem.Insert("1", "2", "4", "2T", drItem("ItemLocationID"), "C13", "Green", False, False, "JD", "", "", Now, drItem("ItemDescriptionID"), "", "", Date.UtcNow)
        ' Passing an existing ID opens the dialog on that item instead of in add mode.
        Using frm As New frmAddEditItem(guidBlank)
            ShowForm(frm)
            frm.txtBarcode.Text = strBarcode & "-2"
            Assert.Equal({"Saved successfully!"}, AnswerMessageBoxes(Sub() ClickButton(frm, "Save")))
        End Using
        ' The new barcode resolves to the same ItemID, so the save updated the existing row rather
        ' than inserting a new one.
        Assert.Equal(guidBlank, clsDBItem.GetDataRow(New SqlParameter("@ItemBarcode", strBarcode & "-2"))("ItemID"))
    End Sub

    <Fact>
    Public Sub ItemsAreListedNarrowedExportedAndRemoved()
        Dim strTag As String = Guid.NewGuid().ToString("N")
        Dim guidLocation As Guid = clsDBLocation.Insert("Site " & strTag, Date.UtcNow)
        Dim guidDescription As Guid = clsDBDescription.Insert("Hook " & strTag, Date.UtcNow)
        ' The two items differ in their two flags (False/False versus True/True), their colour and
        ' their photo path; only this one has a relative photo path.
        Dim guidActive As Guid = clsDBItem.Insert("1", "2", "4", "2T", guidLocation, "C1", "Red", False, False, "JD", "A-" & strTag, "S1-" & strTag, Now, guidDescription, "", "Hook\2T\C1.jpg", Date.UtcNow)
        clsDBItem.Insert("1", "2", "4", "2T", guidLocation, "C2", "Blue", True, True, "JD", "D-" & strTag, "S2-" & strTag, Now, guidDescription, "", Nothing, Date.UtcNow)
        Dim strFile As String = Path.Combine(Path.GetTempPath(), strTag & ".xls")

        Using frm As New frmItem
            ShowForm(frm)
            ' Controls.Find with True searches nested containers, which is needed because the grid
            ' sits inside other controls.
            Dim ugItem As UltraGrid = CType(frm.Controls.Find("dgItem", True)(0), UltraGrid)
            frm.cboLocation.Text = "Site " & strTag
            Dim dicCounts As New Dictionary(Of Integer, Integer)
            ' Each status index gets its own search. The expected counts of 1, 1 and 2 mean that
            ' indexes 0 and 1 each select one of the two items and index 2 selects both.
            For intStatus As Integer = 0 To 2
                frm.cboItemStatus.SelectedIndex = intStatus
                frm.btnSearch.PerformClick()
                dicCounts(intStatus) = ugItem.Rows.Count
            Next
            Assert.Equal(1, dicCounts(0))
            Assert.Equal(1, dicCounts(1))
            Assert.Equal(2, dicCounts(2))
            ' The ItemID column stays in the band, so the form can still read the key, but it is
            ' hidden from view.
            Assert.True(ugItem.DisplayLayout.Bands(0).Columns("ItemID").Hidden)
            Assert.Equal(Color.LightYellow, ugItem.DisplayLayout.Override.HeaderAppearance.BackColor)

            ' The partial serial "S1-" together with the description narrows the results to the
            ' first item alone.
            frm.txtSerialNo.Text = "S1-"
            frm.cboDescription.Text = "Hook " & strTag
            frm.btnSearch.PerformClick()
            Assert.Equal(1, ugItem.Rows.Count)
            Assert.Equal("A-" & strTag, ugItem.ActiveRow.Cells("Barcode").Value)
            ' The blank "[ ]" column shows the row's last-tagged colour.
            Assert.Equal(Color.Red, ugItem.Controls.OfType(Of DataGridView)().First().CurrentRow.Cells(2).Style.BackColor)

            ' The certificate number column (the 14th visible one) links to the photo.
            Dim lstTexts As List(Of String) = AnswerMessageBoxes(Sub() frm.ExcelExport(strFile, frm.dsDataSet))
            Assert.Equal({"Exported sucessfully!"}, lstTexts)
            Using fsFile As New FileStream(strFile, FileMode.Open)
                Dim wbBook As New HSSFWorkbook(fsFile)
                ' NPOI indexes from zero, so cell 13 is the 14th column; row 0 holds the column
                ' names as headers.
                Assert.Equal("ItemCertificateNo", wbBook.GetSheetAt(0).GetRow(0).GetCell(13).StringCellValue)
                ' In the first data row, the formula joins g_strCertDirectory with the item's
                ' relative photo path and shows the certificate number as the link text.
                Assert.Equal("HYPERLINK(""" & g_strCertDirectory & "\Hook\2T\C1.jpg"",""C1"")", wbBook.GetSheetAt(0).GetRow(1).GetCell(13).CellFormula)
            End Using

            ' No photo file was created under g_strCertDirectory, so viewing the certificate is
            ' expected to report that it is missing.
            Assert.Equal({"Cert photo not found!"}, AnswerMessageBoxes(Sub() ClickButton(frm, "View Cert")))

            ' Remove acts on the active row, which is the first item, and the grid is expected to
            ' empty once the item is deleted.
            AnswerMessageBoxes(Sub() ClickButton(frm, "Remove"), DialogResult.Yes)
            Assert.Null(clsDBItem.GetDataRow(New SqlParameter("@ItemID", guidActive)))
            Assert.Equal(0, ugItem.Rows.Count)
        End Using
    End Sub

End Class
