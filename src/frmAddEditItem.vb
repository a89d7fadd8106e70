''' <summary>
''' Windows form that adds or edits one item record; the constructor's Guid picks the mode, and an
''' empty Guid means adding. On load it fills the location and description lists, then loads the
''' stored item into the controls when editing. Save checks the required inputs, and SaveItem then
''' either updates or inserts through clsDBItem. The certificate photo path in
''' m_strCertPhotoFileName comes from the loaded record or from btnCamera_Click, and it is written
''' along with the item. After a save, an edit closes the form, while an add clears the fields for
''' the next entry.
''' </summary>
Public Class frmAddEditItem

    ''' <summary>
    ''' Guid of the item being edited; comparing it with Nothing tests for Guid.Empty, which marks
    ''' add mode.
    ''' </summary>
    Private m_guidID As Guid
    ''' <summary>
    ''' Holds the photo's folder and file name below g_strCertDirectory, not a full path;
    ''' SetDefaults clears it so the next add does not inherit it.
    ''' </summary>
    Private m_strCertPhotoFileName As String
    Public Sub New(ByVal guidID As Guid)

        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_guidID = guidID
    End Sub

    Private Sub frmAddEditItem_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The drop-downs must be bound first, because PopulateData selects entries by
        ' SelectedValue, which only matches once DataSource and ValueMember are set.
        PopulateDropDowns()
        PopulateData()
        ' This runs after PopulateData, so the scanned date shown is always the current time, even
        ' when an edited record had a stored value.
        txtScannedDate.Text = Now


    End Sub

    Private Sub PopulateDropDowns()
        PopulateLocation()
        PopulateDescription()
    End Sub


    Private Sub PopulateDescription()
        Dim dt As DataTable = clsDBDescription.GetDataTable
        ' Sorting the DefaultView and binding the view makes the list alphabetical, and
        ' SelectedIndex -1 leaves nothing chosen, so the Save check forces a pick.
        dt.DefaultView.Sort = "DescriptionDescription ASC"
        cboDescription.DataSource = dt.DefaultView
        cboDescription.DisplayMember = "DescriptionDescription"
        cboDescription.ValueMember = "DescriptionID"
        cboDescription.SelectedIndex = -1
    End Sub

    Private Sub PopulateLocation()
        Dim dt As DataTable = clsDBLocation.GetDataTable
        dt.DefaultView.Sort = "LocationDescription ASC"
        cboLocation.DataSource = dt.DefaultView
        cboLocation.DisplayMember = "LocationDescription"
        cboLocation.ValueMember = "LocationID"
        cboLocation.SelectedIndex = -1
    End Sub


    Private Function SaveItem() As Boolean
        Dim bRetValue As Boolean = True

        Dim strBarcode As String
        Dim strCertNo As String
        Dim guidDescID As Guid
        Dim strLegs As String
        Dim strLength As String
        Dim strSerialNo As String
        Dim strWLL As String
        Dim strSize As String
        Dim guidLocationID As Guid
        Dim strlastTagged As String
        Dim strLastScanned As String
        Dim strInitials As String
        Dim bIsRepaired As Boolean
        Dim bIsOutOfService As Boolean
        Dim strNotes As String = ""

        strBarcode = txtBarcode.Text
        strCertNo = txtCertificateNo.Text
        ' SelectedValue carries the DescriptionID Guid; the Save handler rejects SelectedIndex -1
        ' before this runs.
        guidDescID = cboDescription.SelectedValue
        strLegs = txtLegs.Text
        strLength = txtLength.Text
        strSerialNo = txtSerialNo.Text
        strWLL = txtWLL.Text
        strSize = txtSize.Text
        guidLocationID = cboLocation.SelectedValue
        strlastTagged = cboLastTagged.Text
        strLastScanned = txtScannedDate.Text.Trim
        strInitials = txtInitials.Text
        bIsRepaired = ckbRepair.Checked
        bIsOutOfService = ckbOutOfService.Checked


        'Check for existing record
        Dim dt As DataTable = clsDBItem.GetDataTable(New SqlClient.SqlParameter("@ItemBarcode", strBarcode))

        Dim guidID As Guid
        ' An edit updates the edited item. An add is matched by barcode, so an add whose barcode
        ' already exists updates that record instead of inserting a second one.
        If m_guidID <> Nothing OrElse dt.Rows.Count > 0 Then
            ' In edit mode the form's own Guid wins; otherwise the ItemID of the first row
            ' matching the barcode is updated.
            guidID = If(m_guidID <> Nothing, m_guidID, dt.Rows(0)("ItemID"))

            ' Update receives the item Guid plus one named parameter per column; unlike Insert, no
            ' notes value is sent on this path.
            Dim colExtras As New List(Of SqlClient.SqlParameter)
            colExtras.Add(New SqlClient.SqlParameter("@ItemSize", strSize))
            colExtras.Add(New SqlClient.SqlParameter("@ItemLength", strLength))
            colExtras.Add(New SqlClient.SqlParameter("@ItemNoOfLegs", strLegs))
            colExtras.Add(New SqlClient.SqlParameter("@ItemWWL", strWLL))
            colExtras.Add(New SqlClient.SqlParameter("@ItemLocationID", guidLocationID))
            colExtras.Add(New SqlClient.SqlParameter("@ItemCertificateNo", strCertNo))
            colExtras.Add(New SqlClient.SqlParameter("@ItemLastTagged", strlastTagged))
            colExtras.Add(New SqlClient.SqlParameter("@ItemisRepaired", bIsRepaired))
            colExtras.Add(New SqlClient.SqlParameter("@ItemisOutOfService", bIsOutOfService))
            colExtras.Add(New SqlClient.SqlParameter("@ItemInitials", strInitials))
            colExtras.Add(New SqlClient.SqlParameter("@ItemBarcode", strBarcode))
            colExtras.Add(New SqlClient.SqlParameter("@ItemSerialNo", strSerialNo))
            colExtras.Add(New SqlClient.SqlParameter("@ItemLastScanned", strLastScanned))
            colExtras.Add(New SqlClient.SqlParameter("@ItemDescriptionID", guidDescID))
            colExtras.Add(New SqlClient.SqlParameter("@ItemCertFileName", m_strCertPhotoFileName))
            ' The modification time is recorded in UTC on both the update and the insert path.
            colExtras.Add(New SqlClient.SqlParameter("@ModifiedUTCTime", Date.UtcNow))

            clsDBItem.Update(guidID, colExtras.ToArray)
        Else
            ' A new item is written with empty notes and the current UTC time.
            clsDBItem.Insert(strSize, strLength, strLegs, strWLL, guidLocationID, strCertNo, strlastTagged, bIsRepaired, bIsOutOfService, strInitials, strBarcode, strSerialNo, strLastScanned, guidDescID, strNotes, m_strCertPhotoFileName, Date.UtcNow)
        End If

        Return bRetValue
    End Function

    
    Private Sub PopulateData()

        ' In add mode nothing is loaded and the barcode stays editable.
        If m_guidID = Nothing Then
            txtBarcode.Enabled = True
            Exit Sub
        End If

        Dim ds As DataSet = Nothing
        ds = clsDBItem.GetDataSet(New SqlClient.SqlParameter("@ItemID", m_guidID))

        ' If no row matches the Guid, the controls keep their empty state and the barcode stays as
        ' the designer left it.
        If ds.Tables(0).Rows.Count > 0 Then

            ' The barcode identifies the item, so it is locked while editing.
            txtBarcode.Enabled = False

            ' Concatenating "" turns a DBNull column into an empty string, so null fields show as
            ' blank text.
            txtBarcode.Text = ds.Tables(0).Rows(0)("ItemBarcode") & ""
            txtItemNo.Text = ds.Tables(0).Rows(0)("ItemNo") & ""
            cboLocation.SelectedValue = ds.Tables(0).Rows(0)("ItemLocationID")
            cboLastTagged.Text = ds.Tables(0).Rows(0)("ItemLastTagged") & ""
            txtWLL.Text = ds.Tables(0).Rows(0)("ItemWWL") & ""
            txtSize.Text = ds.Tables(0).Rows(0)("ItemSize") & ""
            txtSerialNo.Text = ds.Tables(0).Rows(0)("ItemSerialNo") & ""
            txtLength.Text = ds.Tables(0).Rows(0)("ItemLength") & ""
            txtCertificateNo.Text = ds.Tables(0).Rows(0)("ItemCertificateNo") & ""
            cboDescription.SelectedValue = ds.Tables(0).Rows(0)("ItemDescriptionID")
            txtLegs.Text = ds.Tables(0).Rows(0)("ItemNoOfLegs") & ""

            If ds.Tables(0).Rows(0)("ItemIsRepaired") = True Then
                ckbRepair.Checked = True
            Else
                ckbRepair.Checked = False
            End If

            If ds.Tables(0).Rows(0)("ItemIsOutOfService") = True Then
                ckbOutOfService.Checked = True
            Else
                ckbOutOfService.Checked = False
            End If

            txtScannedDate.Text = ds.Tables(0).Rows(0)("ItemLastScanned") & ""
            txtInitials.Text = ds.Tables(0).Rows(0)("ItemInitials") & ""

            ' The stored photo path is kept so btnViewCert_Click can open it and a later save
            ' writes it back unchanged.
            m_strCertPhotoFileName = ds.Tables(0).Rows(0)("ItemCertFileName") & ""

            ' A stored record without a barcode gets the box re-enabled so one can be entered.
            If txtBarcode.Text.Trim = "" Then txtBarcode.Enabled = True

        End If


    End Sub

    Private Sub SetDefaults()

        ' Index 0 is the entry cboLastTagged_SelectedIndexChanged treats as no colour.
        cboLastTagged.SelectedIndex = 0
        txtWLL.Text = "0"
        txtSize.Text = "0"
        txtSerialNo.Text = ""
        txtLength.Text = "0"
        txtBarcode.Text = ""
        txtCertificateNo.Text = ""
        cboDescription.SelectedIndex = -1
        txtLegs.Text = "0"
        ckbOutOfService.Checked = False
        cboLocation.SelectedIndex = -1
        ckbRepair.Checked = False
        txtScannedDate.Text = Now
        txtInitials.Text = ""
        m_strCertPhotoFileName = ""
    End Sub

    Private Sub UltraExplorerBar1_ItemClick(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinExplorerBar.ItemEventArgs) Handles UltraExplorerBar1.ItemClick

        Select Case e.Item.Key

            ' Checks run in order and the first failure shows its message and stops the save, so
            ' only one problem is reported per click.
            Case "Save" : If txtBarcode.Text.Trim = "" Then
                    MessageBox.Show("Please Enter a Barcode.", "Information")
                    Exit Sub
                ElseIf cboLocation.SelectedIndex = -1 Then
                    MessageBox.Show("Please Select Location.", "Information")
                    Exit Sub
                ElseIf cboDescription.SelectedIndex = -1 Then
                    MessageBox.Show("Please Select Description.", "Information")
                    Exit Sub
                ElseIf cboLastTagged.SelectedIndex = -1 Then
                    MessageBox.Show("Please Select when Last Tagged.", "Information")
                    Exit Sub
                End If

                SaveItem()

                MessageBox.Show("Saved successfully!")
                ' The fields are reset before the check, so an add leaves the form open and empty
                ' for the next item, while an edit closes it.
                SetDefaults()

                If m_guidID <> Nothing Then
                    Me.Close()
                End If
            Case "Exit"
                Me.Close()
        End Select

    End Sub

    Private Sub btnViewCert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnViewCert.Click

        ' The stored relative path is joined to the certificate directory; if the file is not
        ' there, only a message is shown.
        Dim strFilePath As String = g_strCertDirectory & "\" & m_strCertPhotoFileName

        If System.IO.File.Exists(strFilePath) Then
            OpenWithDesktop(strFilePath)
        Else
            MessageBox.Show("No photo found!")
        End If

    End Sub

    Private Sub btnCamera_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCamera.Click
        Dim strDescription As String = cboDescription.Text
        Dim strWWL As String = txtWLL.Text.Trim
        Dim strCertificateNo As String = txtCertificateNo.Text.Trim

        ' Description, WWL and certificate number are required because they are passed to
        ' GetCertFilePath and GetCertFolderPath to name the copied photo.
        If strDescription.Length = 0 Then
            MessageBox.Show("Please select Description")
        ElseIf strWWL.Length = 0 Then
            MessageBox.Show("Please enter Item WWL")
        ElseIf strCertificateNo.Length = 0 Then
            MessageBox.Show("Please enter Certificate No.")
        Else
            OpenFileDialog1.Filter = "JPEG (*.jpg;*.jpeg)|*.jpg;*.jpeg|PNG (*.png)|*.png|All files (*.*)|*.*"
            OpenFileDialog1.FilterIndex = 1
            If OpenFileDialog1.ShowDialog() = DialogResult.OK Then
                Dim strCertFilePath As String = GetCertFilePath(strDescription, strWWL, strCertificateNo)
                ' Overwrite is on, so choosing a photo again for the same description, WWL and
                ' certificate number replaces the earlier file.
                System.IO.File.Copy(OpenFileDialog1.FileName, strCertFilePath, True)
                Dim fi As New System.IO.FileInfo(strCertFilePath)

                ' Only the folder from GetCertFolderPath plus the copied file's name is kept;
                ' btnViewCert_Click prefixes g_strCertDirectory to rebuild the full path.
                m_strCertPhotoFileName = GetCertFolderPath(strDescription, strWWL) & "\" & fi.Name
            End If

        End If
    End Sub

    Private Sub cboLastTagged_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboLastTagged.SelectedIndexChanged

        ' Any entry after the first is read as a colour name, so an entry reading "Red" paints the
        ' panel red; index 0 or no selection restores the default control colour.
        If cboLastTagged.SelectedIndex > 0 Then
            pQuarter.BackColor = Color.FromName(cboLastTagged.Text)
        Else
            pQuarter.BackColor = SystemColors.Control
        End If

    End Sub

End Class
