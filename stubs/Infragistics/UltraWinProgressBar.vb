' Stand-in for Infragistics.Win.UltraWinProgressBar (Infragistics NetAdvantage UltraProgressBar): the sync
' progress of frmDataSync, a Windows Forms ProgressBar (0 to 100) whose Value and Text are set by the form.
Imports System.Windows.Forms

Namespace Infragistics.Win.UltraWinProgressBar

    ''' <summary>A progress bar from 0 to 100 (Value and Text come from ProgressBar).</summary>
    Public Class UltraProgressBar
        Inherits ProgressBar
    End Class

End Namespace
