' Form for choosing an appearance animation and a disappearance animation from two combo boxes,
' with a duration and a delay typed as text. Each combo entry pairs a label with an integer code;
' both lists share the codes 0–6, 256 and 272, and each list also has codes of its own. The
' Validating handlers evaluate the typed text and cancel leaving the box when the value is out of
' range.
Imports System.ComponentModel

Public Class frmAnimation

	Public Centered As Boolean

	' コンストラクタ
	Public Sub New()
		' この呼び出しはデザイナーで必要です。
		InitializeComponent()
		' InitializeComponent() 呼び出しの後で初期化を追加します。
		With cmbAnim
			.Items.Add(New ListItem("なし", 0))
			.Items.Add(New ListItem("右ワイプ（→）", 1))
			.Items.Add(New ListItem("左ワイプ（←）", 2))
			.Items.Add(New ListItem("下ワイプ（↓）", 3))
			.Items.Add(New ListItem("上ワイプ（↑）", 4))
			.Items.Add(New ListItem("中心から外にワイプ", 5))
			.Items.Add(New ListItem("外から中心にワイプ", 6))
			.Items.Add(New ListItem("右ストレッチ（→）", 17))
			.Items.Add(New ListItem("左ストレッチ（←）", 18))
			.Items.Add(New ListItem("下ストレッチ（↓）", 19))
			.Items.Add(New ListItem("上ストレッチ（↑）", 20))
			.Items.Add(New ListItem("中心から外にストレッチ", 21))
			.Items.Add(New ListItem("中心から外にストレッチブラー", 22))
			.Items.Add(New ListItem("右スライドイン（→）", 33))
			.Items.Add(New ListItem("左スライドイン（←）", 34))
			.Items.Add(New ListItem("下スライドイン（↓）", 35))
			.Items.Add(New ListItem("上スライドイン（↑）", 36))
			.Items.Add(New ListItem("アルファブレンド", 256))
			.Items.Add(New ListItem("点滅後表示", 272))
			.Items.Add(New ListItem("ムーブ（色合成なし）", 512))
			.Items.Add(New ListItem("ムーブ（色合成あり）", 513))
			' Index 0 is the entry with code 0, so no animation is preselected.
			.SelectedIndex = 0
		End With
		' This list has no stretch or move entries; in their place it has shrink (49–53) and
		' slide-out (65–68) codes.
		With cmbHide
			.Items.Add(New ListItem("なし", 0))
			.Items.Add(New ListItem("右ワイプ（→）", 1))
			.Items.Add(New ListItem("左ワイプ（←）", 2))
			.Items.Add(New ListItem("下ワイプ（↓）", 3))
			.Items.Add(New ListItem("上ワイプ（↑）", 4))
			.Items.Add(New ListItem("中心から外にワイプ", 5))
			.Items.Add(New ListItem("外から中心にワイプ", 6))
			.Items.Add(New ListItem("右シュリンク（→）", 49))
			.Items.Add(New ListItem("左シュリンク（←）", 50))
			.Items.Add(New ListItem("下シュリンク（↓）", 51))
			.Items.Add(New ListItem("上シュリンク（↑）", 52))
			.Items.Add(New ListItem("外から中心にシュリンク", 53))
			.Items.Add(New ListItem("右スライドアウト（→）", 65))
			.Items.Add(New ListItem("左スライドアウト（←）", 66))
			.Items.Add(New ListItem("下スライドアウト（↓）", 67))
			.Items.Add(New ListItem("上スライドアウト（↑）", 68))
			.Items.Add(New ListItem("アルファブレンド", 256))
			.Items.Add(New ListItem("点滅後消去", 272))
			.SelectedIndex = 0
		End With
	End Sub

	Private Sub txtTime_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtTime.Validating
		' The text is evaluated as an expression, and its Real part is checked, so "0" or "-1"
		' both fail here.
		If Eval(txtTime.Text).Real <= 0 Then
			GMsgBox("アニメーションの所要時間に0以下の値は設定できません。", vbOKOnly, "", Nothing, 0)
			' Cancelling keeps focus in the box until a positive value is entered.
			e.Cancel = True
		End If
	End Sub

	Private Sub txtDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtDelay.Validating
		' Unlike the duration, a delay of exactly zero is accepted; only negatives fail.
		If Eval(txtDelay.Text).Real < 0 Then
			GMsgBox("アニメーションの遅延時間に負の値は設定できません。", vbOKOnly, "", Nothing, 0)
			e.Cancel = True
		End If
	End Sub

End Class
