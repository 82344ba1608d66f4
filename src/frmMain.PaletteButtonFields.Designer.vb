Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnColor_5 As System.Windows.Forms.Button
    Friend WithEvents btnColor_44 As System.Windows.Forms.Button
    Friend WithEvents btnColor_36 As System.Windows.Forms.Button
    Friend WithEvents btnColor_28 As System.Windows.Forms.Button
    Friend WithEvents btnColor_20 As System.Windows.Forms.Button
    Friend WithEvents btnColor_12 As System.Windows.Forms.Button
    Friend WithEvents btnColor_4 As System.Windows.Forms.Button
    Friend WithEvents btnColor_43 As System.Windows.Forms.Button
    Friend WithEvents btnColor_35 As System.Windows.Forms.Button
    Friend WithEvents btnColor_27 As System.Windows.Forms.Button
    Friend WithEvents btnColor_19 As System.Windows.Forms.Button
    Friend WithEvents btnColor_11 As System.Windows.Forms.Button
    Friend WithEvents btnColor_3 As System.Windows.Forms.Button
    Friend WithEvents btnColor_42 As System.Windows.Forms.Button
    Friend WithEvents btnColor_34 As System.Windows.Forms.Button
    Friend WithEvents btnColor_26 As System.Windows.Forms.Button
    Friend WithEvents btnColor_18 As System.Windows.Forms.Button
    Friend WithEvents btnColor_10 As System.Windows.Forms.Button
    Friend WithEvents btnColor_2 As System.Windows.Forms.Button
    Friend WithEvents btnColor_41 As System.Windows.Forms.Button
    Friend WithEvents btnColor_33 As System.Windows.Forms.Button
    Friend WithEvents btnColor_25 As System.Windows.Forms.Button
    Friend WithEvents btnColor_17 As System.Windows.Forms.Button
    Friend WithEvents btnColor_9 As System.Windows.Forms.Button
    Friend WithEvents btnColor_1 As System.Windows.Forms.Button
    Friend WithEvents btnColor_40 As System.Windows.Forms.Button
    Friend WithEvents btnColor_32 As System.Windows.Forms.Button
    Friend WithEvents btnColor_24 As System.Windows.Forms.Button
    Friend WithEvents btnColor_16 As System.Windows.Forms.Button
    Friend WithEvents btnColor_8 As System.Windows.Forms.Button
    Friend WithEvents btnColor_0 As System.Windows.Forms.Button
    Friend WithEvents MenuGroup_ApplyBorder As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLineOnAxis As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCanvasTrim3 As System.Windows.Forms.ToolStripMenuItem

End Class
