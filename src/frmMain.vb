Public Class frmMain

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The title text comes from the application's assembly product name and version.
        Me.Text = Application.ProductName & "    Version - " & Application.ProductVersion
        lblMsg.Text = My.Application.Info.Copyright
    End Sub

    Private Sub btnDataSync_Click(sender As Object, e As EventArgs) Handles btnDataSync.Click
        Dim f As New frmDataSync
        f.ShowDialog()
    End Sub

    Private Sub btnExit_Click(sender As Object, e As EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub btnItems_Click(sender As Object, e As EventArgs) Handles btnItems.Click
        Dim f As New frmItem
        f.ShowDialog()
    End Sub

    Private Sub btnLocations_Click(sender As Object, e As EventArgs) Handles btnLocations.Click
        Dim f As New frmLocation
        f.ShowDialog()
    End Sub

    Private Sub btnReport_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnDescription_Click(sender As Object, e As EventArgs) Handles btnDescription.Click
        Dim f As New frmDescription
        f.ShowDialog()
    End Sub

    Private Sub btnSettings_Click(sender As Object, e As EventArgs) Handles btnSettings.Click
        Using f As New frmAdminPass
            ' Only a DialogResult of OK opens settings; cancelling or closing the password dialog
            ' returns straight to the menu.
            If f.ShowDialog = Windows.Forms.DialogResult.OK Then
                Using d As New frmSettings
                    d.ShowDialog()
                End Using
            End If
        End Using

    End Sub
End Class
