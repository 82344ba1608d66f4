' Declares part of the main form: menu item fields for outlier, dictionary, data conversion,
' winding, name search and figure hiding commands, plus enums that pick alignment reference, file
' conversion path and color target, and a small value structure describing how a shape is drawn.
Partial Friend Class frmMain
    Inherits Form

#Region "Windows フォーム デザイナーで必要です。"
#End Region
    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new menu item to one moves every
    ''' Handles-clause handler onto the new instance.
    ''' </summary>
    Friend WithEvents MenuOutlier As ToolStripMenuItem
    Friend WithEvents MenuSpellCheck_EditDictionary As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator142 As ToolStripSeparator
    Friend WithEvents MenuData_ConvX As ToolStripMenuItem
    Friend WithEvents MenuData_ConvY As ToolStripMenuItem
    Friend WithEvents MenuCreateWinding As ToolStripMenuItem
    Friend WithEvents MenuFindObjectName As ToolStripMenuItem
    Friend WithEvents MenuFigHide As ToolStripMenuItem

    '// アラインモード定数
    Public Enum AlignModeConstants
        '// 選択オブジェクト内で整列
        ALIGNMODE_SELECT
        '// アクティブオブジェクトを基準に整列
        ALIGNMODE_ACTIVE
        '// ガイドを基準に整列
        ALIGNMODE_GUIDE
    End Enum
    '// 変換系
    Public Enum ConvertModeConstants
        '// 新規で開く
        CONVERT_NEW
        '// 変換ダイアログを表示して開く
        CONVERT_SHOWDIALOG
        '// 変換ダイアログを表示せずに開く
        CONVERT_NODIALOG
        '// 元画像から開く（右クリックでインポートで使用）
        CONVERT_NEW_FROMAO
        '// 出力フォーマットダイアログを表示してインポートする(CONVERT_NEW_FROMAO時に使用)
        CONVERT_SHOWFORMAT
        '// 新しい座標軸を作成する前に呼び出す
        CONVERT_BEFORECALLSUB = CONVERT_NEW
    End Enum
    '// シェイプの構造体
    Private Structure SHAPE
        ''' <summary>
        ''' SHAPE is a value type, so a copy taken from an array or list must be written back for
        ''' changes to stick.
        ''' </summary>
        Dim Bounds As Rectangle  '// シェイプの外枠
        Dim DrawWidth As Integer  '// 線の太さ
        Dim DrawColor As Color
        Dim Visible As Boolean  '// 透過
    End Structure

    '// 色選択ダイアログボックスモード定数
    Public Enum WhichColorConstants
        '// 線の色
        WC_LINE
        '// ぬりつぶしの色
        WC_FILL
        '// 背景色
        WC_BACK
        '// 文字列の色
        WC_TEXT
    End Enum

End Class
