Partial Class frmSheet
    Inherits DialogForm

    Friend WithEvents MenuOtherCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyExcg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyAsRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyAsCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuOtherPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteExcg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteAsRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteAsCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteFromRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPasteFromCol As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SepCopyToWorksheet As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCopyToWorksheet As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyExcgValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyAsRowValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyAsColValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyBarValue As System.Windows.Forms.ToolStripSeparator

    Public Sub New()
        InitializeComponent()
    End Sub

    Friend WithEvents MenuCopyBothColsValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCopyBothRowsValue As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStatusBar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStatusSum As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStatusMean As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStatusMax As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStatusMin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlSum As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlMean As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlMin As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents pnlMax As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuPasteAnotherTab As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSync As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSyncGuide As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuTopMost As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuDeriv As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDerivs_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDerivs_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDerivs_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSGolay As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuButter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents MenuDisps_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents xs2 As XSheet
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuCopySameRows As System.Windows.Forms.ToolStripMenuItem
End Class
