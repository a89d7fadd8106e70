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

End Module
