Imports System.Reflection
Imports System.Windows.Forms

' The tests share the program's globals (connection strings, the device), so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the SQL Server stand-in that .ci/run starts, and an answer to the message
''' boxes that the forms show.
''' </summary>
Friend Module TestSupport

    ''' <summary>
    ''' Points the program at the SQL Server stand-in named in Tests.dll.config.
    ''' </summary>
    Friend Sub UseStandIn()
        g_strConnectionString = System.Configuration.ConfigurationManager.AppSettings("TestSQLConnectionString")
    End Sub

    ''' <summary>
    ''' Runs actAction while a timer answers every message box it shows with resAnswer, and returns
    ''' the texts of those message boxes in order.
    ''' </summary>
    Friend Function AnswerMessageBoxes(ByVal actAction As Action, Optional ByVal resAnswer As DialogResult = DialogResult.OK) As List(Of String)
        Dim lstTexts As New List(Of String)
        Using tmrAnswer As New Timer With {.Interval = 100}
            AddHandler tmrAnswer.Tick, Sub()
                                           For Each frmOpen As Form In Application.OpenForms.Cast(Of Form).ToList()
                                               If frmOpen.GetType().Name = "MessageBoxForm" Then
                                                   lstTexts.Add(CStr(frmOpen.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frmOpen)))
                                                   frmOpen.DialogResult = resAnswer
                                               End If
                                           Next
                                       End Sub
            tmrAnswer.Start()
            actAction()
        End Using
        Return lstTexts
    End Function

    ''' <summary>
    ''' Shows frmForm as the program does, so that its Load handler runs.
    ''' </summary>
    Friend Sub ShowForm(ByVal frmForm As Form)
        frmForm.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Clicks the button among ctlParent's controls (an explorer bar's entries too) that shows
    ''' strText, as a user would.
    ''' </summary>
    Friend Sub ClickButton(ByVal ctlParent As Control, ByVal strText As String)
        FindButton(ctlParent, strText).PerformClick()
        Application.DoEvents()
    End Sub

    Private Function FindButton(ByVal ctlParent As Control, ByVal strText As String) As Button
        For Each ctlChild As Control In ctlParent.Controls
            If TypeOf ctlChild Is Button AndAlso ctlChild.Text = strText Then Return CType(ctlChild, Button)
            Dim btnFound As Button = FindButton(ctlChild, strText)
            If btnFound IsNot Nothing Then Return btnFound
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes the grid row whose strColumn cell holds objValue the active row, as a user's click on it
    ''' does.
    ''' </summary>
    Friend Sub SelectGridRow(ByVal ugGrid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal strColumn As String, ByVal objValue As Object)
        Dim dgvGrid As DataGridView = ugGrid.Controls.OfType(Of DataGridView)().First()
        For Each dgvRow As DataGridViewRow In dgvGrid.Rows
            If Object.Equals(dgvRow.Cells(strColumn).Value, objValue) Then
                dgvGrid.CurrentCell = dgvRow.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                Exit Sub
            End If
        Next
        Throw New InvalidOperationException("No grid row holds " & objValue.ToString())
    End Sub

    ''' <summary>
    ''' Pumps the form's messages until blnDone holds or the seconds run out.
    ''' </summary>
    Friend Sub WaitFor(ByVal blnDone As Func(Of Boolean), Optional ByVal intSeconds As Integer = 15)
        Dim dtEnd As Date = Now.AddSeconds(intSeconds)
        Do Until blnDone() OrElse Now > dtEnd
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

End Module
