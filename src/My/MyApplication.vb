' At startup, the application checks that its expression-evaluation library works by evaluating
' "2", and if it gets zero, it copies VbEval_old.dll over VbEval.dll and tries again, quitting if
' evaluation still fails. It then records the evaluator version and warns, without stopping, when
' imgctl or alpha blending is unavailable. SafeCopy removes the target file, clearing its
' attributes if needed, before copying.
Namespace My
    Partial Friend Class MyApplication
        'アプリケーションの起動時に初期化する
        Private Sub MyApplication_Startup(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup
            ' Under Resume Next, a throwing evaluator call leaves v at zero, so the zero checks
            ' also catch load failures.
            On Error Resume Next
            EvalReg(&H171171BA)

            '### 2010/03/13 確保しておく領域が青天井なのを止める
            Call InitializeHelp()

            Dim v = Eval("2").Real
            If v = 0 Then
                'システムフォルダからあらかじめダウンロードしたvbeval.dllではなく
                '97版のvbeval_old.dllが読み込まれてしまった場合の対処

                Dim appPath = My.Application.Info.DirectoryPath

                ' Makes sure the folder ends in a backslash, so "C:\App" becomes "C:\App\" before
                ' file names are appended.
                If Right(appPath, 1) <> "\" Then
                    appPath &= "\"
                End If

                If System.IO.File.Exists(appPath & "VbEval_old.dll") Then
                    SafeCopy(appPath & "VbEval_old.dll", appPath & "VbEval.dll")

                    EvalReg(&H171171BA)
                    v = Eval("2").Real
                End If
            End If
            If v = 0 Then
                MsgBox("数式評価DLLを呼び出すことができません。" & vbCrLf &
                       "メタファイルコンポーザを使用するには、MetafileComposer.exeと同じフォルダまたはWindowsのシステムフォルダにvbeval.dllが必要です。",
                       MsgBoxStyle.Exclamation, "起動チェック")
                End
            End If

            SetEvalErrorMode(EvalErrorMode.EEM_NoShow)
            ' The version is the real part plus 0.01 times the imaginary part, so 3 + 5i becomes
            ' 3.05.
            pubEvalVersion = Eval("ver(0)").Real + 0.01 * Eval("ver(0)").Imag
            SetEvalErrorMode(EvalErrorMode.EEM_DefaultShow)

            pubUseImgCtl = ImgctlVersion() > 0
            If Not pubUseImgCtl Then
                MsgBox("imgctl.dll（鈴木氏作）を呼び出すことができません。" & vbCrLf &
                       "ビットマップ処理の機能が制限されます。" & vbCrLf &
                       "正常にメタファイルコンポーザを使用するには、MetafileComposer.exeと同じフォルダまたはWindowsのシステムフォルダにimgctl.dllが必要です。",
                       MsgBoxStyle.Exclamation, "起動チェック")
            End If

            If Not AlphaBlendCheck() Then
                MsgBox("ビットマップの半透明表示を使うにはWindowsのシステムフォルダにmsimg32.dllが必要です。" & vbCrLf & "このまま実行できますが、半透明表示は無効になります。",
                       MsgBoxStyle.Information)
            End If

        End Sub

        Private Sub SafeCopy(ByVal f1 As String, ByVal f2 As String)
            On Error Resume Next

            If System.IO.File.Exists(f2) Then System.IO.File.Delete(f2)

            If System.IO.File.Exists(f2) Then
                ' Clears the read-only and hidden bits and keeps the rest, so 33 (read-only plus
                ' archive) becomes 32.
                SetAttr(f2, (GetAttr(f2) Or vbReadOnly Or vbHidden) Xor (vbReadOnly Or vbHidden))
                System.IO.File.Delete(f2)
            End If

            ' File.Copy without overwrite throws on an existing target, so a file that could not
            ' be deleted ends the program here.
            If System.IO.File.Exists(f2) Then
                MsgBox("現在の環境でメタファイルコンポーザを起動するには、" & f1 & "を" & f2 & "にコピーする必要があります。" & vbCrLf &
                       "CD-ROMなどの読み取り専用のメディアから起動しているときは、アプリケーションのフォルダをハードディスクなどにコピーした後、フォルダの読み取り専用属性を解除してから起動しなおしてください。",
                       MsgBoxStyle.Exclamation, "起動チェック")
                End
            End If

            System.IO.File.Copy(f1, f2)

        End Sub

    End Class
End Namespace
