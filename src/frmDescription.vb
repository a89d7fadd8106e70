Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' Lists, adds, edits and deletes the descriptions that items are given, as frmLocation does for
''' locations.
''' </summary>
Public Class frmDescription

    Private m_dsDataSet As DataSet = Nothing
    Private m_daAdapter As SqlDataAdapter = Nothing

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            Dim strDescription As String = Me.txtDescription.Text.Trim

            ' Blank or whitespace-only input is ignored without a message.
            If strDescription.Length = 0 Then Exit Sub

            clsDBDescription.Insert(strDescription, Date.UtcNow)
            PopulateDataGrid()
            Me.txtDescription.Text = ""
        Catch ex As Exception
            MessageBox.Show("Error Saving Description.")
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Deleting needs one active row and no multi-row selection.
        If Me.dgView.ActiveRow Is Nothing OrElse Me.dgView.Selected.Rows.Count > 1 Then
            MessageBox.Show("Please choose a record!")
        ElseIf MessageBox.Show("Are you sure you want to delete this record?", "Confirmation", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            Try
                clsDBDescription.Delete(CType(Me.dgView.ActiveRow.Cells("DescriptionID").Value, System.Guid))
                PopulateDataGrid()
            Catch ex As Exception
                MessageBox.Show("Error Deleting Description.")
            End Try
        End If
    End Sub

    Private Sub PopulateDataGrid()
        Try
            Const cmSql As String = "SELECT DescriptionID, DescriptionDescription AS [Description], ModifiedUTCTime " & _
            "FROM Description " & _
            "ORDER BY DescriptionDescription ASC"

            ' A new adapter is built on each reload, and grid edits are saved through the latest one.
            m_daAdapter = New SqlDataAdapter(cmSql, g_strConnectionString)
            m_dsDataSet = New DataSet()
            m_daAdapter.Fill(m_dsDataSet)

            Me.dgView.DataSource = m_dsDataSet.Tables(0)

            ' Hidden, not dropped: Delete reads DescriptionID and a grid edit writes ModifiedUTCTime.
            Me.dgView.DisplayLayout.Bands(0).Columns("DescriptionID").Hidden = True
            Me.dgView.DisplayLayout.Bands(0).Columns("ModifiedUTCTime").Hidden = True
        Catch ex As Exception
            MessageBox.Show("Error Populating Description Grid")
        End Try
    End Sub

    Private Sub frmDescription_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopulateDataGrid()
    End Sub

    Private Sub dgView_AfterCellUpdate(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinGrid.CellEventArgs) Handles dgView.AfterCellUpdate
        ' Writing the timestamp below updates a cell too; this check keeps that write from starting
        ' another save.
        If e.Cell.Column.Header.Caption <> "ModifiedUTCTime" Then
            Try
                e.Cell.Row.Cells("ModifiedUTCTime").Value = DateTime.UtcNow
                dgView.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.CommitRow)
                dgView.UpdateData()

                ' The builder derives the UPDATE from the adapter's SELECT, keyed on DescriptionID.
                Dim cb As New SqlCommandBuilder(Me.m_daAdapter)
                cb.GetUpdateCommand()
                Me.m_daAdapter.Update(Me.dgView.DataSource)
            Catch ex As Exception
                MessageBox.Show("Error Saving Description.")
            End Try
        End If
    End Sub

End Class
