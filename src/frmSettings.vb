Public Class frmSettings

    Sub New(ByVal SWVer As String) 'String passed IS NOT working

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub btnExitProgram_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitProgram.Click
        Me.Close()
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Saved exactly as typed, so an empty box saves an empty directory.
        g_strCertDirectory = txtCertDirectory.Text

        g_AppSettings.CertDirectory = g_strCertDirectory
        g_AppSettings.SaveSettings()

        Me.Close()
    End Sub

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Exit closes without saving, so the global keeps this value unless Save/Exit is pressed.
        txtCertDirectory.Text = g_strCertDirectory
    End Sub

    Private Sub btnDatabase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDatabase.Click
        Dim frm = New frmDatabaseConnection()
        frm.ShowDialog()

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        ' Cancelling the picker keeps whatever is already in the box.
        If (Me.FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
            Me.txtCertDirectory.Text = Me.FolderBrowserDialog1.SelectedPath
        End If
    End Sub

End Class
