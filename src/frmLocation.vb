' Lets a user list, add, edit and delete Location rows from a grid. Loading the form, and each add
' or delete, reloads the whole table through PopulateDataGrid, which replaces the adapter and
' dataset held in the fields. Edits made in the grid are stamped with a UTC time and written back
' through that same adapter, so PopulateDataGrid must have run before any edit is saved.
Imports System.Data
Imports System.Data.SqlClient
Public Class frmLocation

    Public intIndex As Integer
    ''' <summary>
    ''' Replaced on every reload, so the edit handler saves through whichever adapter was created
    ''' last.
    ''' </summary>
    Private m_dsDataSet As DataSet = Nothing
    Private m_daAdapter As SqlDataAdapter = Nothing


    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim LocationID As Guid
        Try
            Dim strLocation As String

            strLocation = Me.txtLocation.Text.Trim

            ' Blank or whitespace-only input is ignored without any message.
            If strLocation.Length = 0 Then Exit Sub

            clsDBLocation.AddLocation(strLocation, LocationID)
            ' Reload so the new row appears in its sorted position.
            PopulateDataGrid()
            Me.txtLocation.Text = ""
        Catch ex As Exception
            MessageBox.Show("Error Saving Location.")
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim DeleteRecord As Guid
        Dim ans As Integer

        ' Deletion needs exactly one active row. With no active row, or with two or more rows
        ' selected, the user is asked to pick a record instead.
        If Me.dgView.ActiveRow Is Nothing OrElse Me.dgView.Selected.Rows.Count > 1 Then
            ans = 0
        Else
            ans = 1
        End If

        If ans Then
            If MessageBox.Show("Are you sure you want to delete this record?", "Confirmation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                DeleteRecord = CType(Me.dgView.ActiveRow.Cells("LocationID").Value, System.Guid)
                clsDBLocation.Delete(DeleteRecord)
                PopulateDataGrid()
            End If
        Else
            MessageBox.Show("Please choose a record!")
        End If
    End Sub

    Private Sub PopulateDataGrid()
        Try

            ' LocationID is selected, though hidden, so the command builder can identify each row
            ' when it updates.
            Const cmSql As String = "SELECT LocationID, LocationDescription AS [Location Description], ModifiedUTCTime " & _
            "FROM Location " & _
            "ORDER BY LocationDescription ASC"

            m_daAdapter = New SqlDataAdapter(cmSql, g_strConnectionString)
            m_dsDataSet = New DataSet()
            m_daAdapter.Fill(m_dsDataSet)

            ' The table has no default key, so a row typed into the add row gets a new LocationID.
            AddHandler m_dsDataSet.Tables(0).TableNewRow, Sub(objSender, eRow) eRow.Row("LocationID") = Guid.NewGuid
            Me.dgView.DataSource = m_dsDataSet.Tables(0)


           Me.dgView.DisplayLayout.Bands(0).Columns("LocationID").Hidden = True
           Me.dgView.DisplayLayout.Bands(0).Columns("ModifiedUTCTime").Hidden = True

        Catch ex As SqlException

            ' SQL errors pass to the caller with only their message kept, while other errors are
            ' shown here.
            Throw New Exception(ex.Message)
        Catch ex As Exception
            MessageBox.Show("Error Populating Location Grid")

        End Try
    End Sub

    Private Sub frmLocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateDataGrid()
    End Sub

    Private Sub dgView_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles dgView.AfterCellUpdate
        ' Writing the timestamp below fires this event again for that column, and skipping that
        ' column stops the handler from re-entering itself.
        If e.Cell.Column.Header.Caption <> "ModifiedUTCTime" Then
            Try
                e.Cell.Row.Cells("ModifiedUTCTime").Value = DateTime.UtcNow
                ' Commit the row and push the grid values into the bound table before the adapter
                ' reads its changes.
                dgView.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)
                dgView.UpdateData()

                Dim cb As SqlCommandBuilder
                cb = New SqlCommandBuilder(Me.m_daAdapter)
                cb.GetUpdateCommand()

                Me.m_daAdapter.AcceptChangesDuringFill = True
                Me.m_daAdapter.AcceptChangesDuringUpdate = True
                ' Sends only the rows changed since the last fill or update.
                Me.m_daAdapter.Update(Me.dgView.DataSource)
            Catch ex As Exception
                MessageBox.Show("Error Saving Location.")
            End Try
        End If
    End Sub

End Class
