''' <summary>
''' Shows and changes the SQL Server connection string that the program uses, and saves it in the
''' settings file.
''' </summary>
Public Class frmDatabaseConnection

    Private Sub frmDatabaseConnection_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        txtConnectionString.Text = g_AppSettings.SQLConnectionString
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Used at once by every form and data class, and kept for the next start.
        g_strConnectionString = txtConnectionString.Text.Trim
        g_AppSettings.SQLConnectionString = g_strConnectionString
        g_AppSettings.SaveSettings()

        Me.Close()
    End Sub

    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class
