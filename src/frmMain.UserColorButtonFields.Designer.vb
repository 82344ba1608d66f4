Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnColor_48 As Button
    Friend WithEvents btnColorUser_Create As Button
    Friend WithEvents btnColorUser_15 As Button
    Friend WithEvents btnColorUser_7 As Button
    Friend WithEvents btnColorUser_14 As Button
    Friend WithEvents btnColorUser_6 As Button
    Friend WithEvents btnColorUser_13 As Button
    Friend WithEvents btnColorUser_5 As Button
    Friend WithEvents btnColorUser_12 As Button
    Friend WithEvents btnColorUser_4 As Button
    Friend WithEvents btnColorUser_11 As Button
    Friend WithEvents btnColorUser_3 As Button
    Friend WithEvents btnColorUser_10 As Button
    Friend WithEvents btnColorUser_2 As Button
    Friend WithEvents btnColorUser_9 As Button
    Friend WithEvents btnColorUser_1 As Button
    Friend WithEvents btnColorUser_8 As Button
    Friend WithEvents btnColorUser_0 As Button
    Friend WithEvents btnTransparentColor As Button
    Friend WithEvents btnColor_47 As Button
    Friend WithEvents btnColor_39 As Button
    Friend WithEvents btnColor_31 As Button
    Friend WithEvents btnColor_23 As Button
    Friend WithEvents btnColor_15 As Button
    Friend WithEvents btnColor_7 As Button
    Friend WithEvents btnColor_46 As Button
    Friend WithEvents btnColor_38 As Button
    Friend WithEvents btnColor_30 As Button
    Friend WithEvents btnColor_22 As Button
    Friend WithEvents btnColor_14 As Button
    Friend WithEvents btnColor_6 As Button
    Friend WithEvents btnColor_45 As Button
    Friend WithEvents btnColor_37 As Button
    Friend WithEvents btnColor_29 As Button
    Friend WithEvents btnColor_21 As Button
    Friend WithEvents btnColor_13 As Button
End Class
