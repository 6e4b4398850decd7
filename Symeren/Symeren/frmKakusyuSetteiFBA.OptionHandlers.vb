' Event handlers for a settings form that keep its controls consistent: checkboxes enable or
' disable the inputs they govern and reset them to blank or "0", paired yen/percent checkboxes are
' kept mutually exclusive, and time and interval entries are checked when the user leaves them.
' The delivery-company tab control and the "set as standard" checkbox share the form-level
' intDeliverNo: the tab handler reads it to show the check state and the checkbox click writes it.
' For the "other" delivery tabs, the shipping method and company are copied from the
' otherShipMethodName and otherDeliveryName arrays, with the company combo's TextChanged handler
' detached during the copy. A test button sends mail through SendMail only when the on-screen mail
' settings match the saved environment values, and it maps known SMTP error text to hints before
' passing the exception to ErrorHandler.ProcessError. Another button opens an Amazon seller page
' in the default browser.
Option Explicit On

Imports VBReport
Imports Symeren.DataBase
Imports System.Drawing.Printing

Imports System.Net
Imports System.Web.Script.Serialization



Namespace Symeren
	Partial Public Class frmKakusyuSetteiFBA
		Inherits System.Windows.Forms.Form

#Region "基本設定　メール"

		''' <summary>
		''' The sheet-count group is visible only while separate printing is selected; the handler
		''' also runs when the radio button is cleared, so the group hides again.
		''' </summary>
		Private Sub rdbSeparatePrint_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbSeparatePrint.CheckedChanged

			If rdbSeparatePrint.Checked Then
				Me.grpSheetSu.Visible = True
			Else
				Me.grpSheetSu.Visible = False
			End If
		End Sub

		''' <summary>
		''' Refreshes the standard-company checkbox and the shipping fields for the clicked tab; the
		''' caption is built from the tab text, so a tab titled T gives "Tを標準として設定する。".
		''' </summary>
		Private Sub tbpDelivCompGreet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbpDelivCompGreet.Click

			Dim strGetTitle As String
			Dim intGetNo As Integer

			Dim intStandardNo As Integer

			strGetTitle = Me.tbpDelivCompGreet.SelectedTab.Text											'配送会社名取得　タイトル20160624✔
			Me.ckbDeliveryAuto.Text = strGetTitle & "を標準として設定する。"											'標準設定チェックボックス文字変更

			' intDeliverNo is a 1-based tab number and SelectedIndex is 0-based, so tab index 2
			' matches intDeliverNo 3. Setting Checked here does not raise ckbDeliveryAuto_Click,
			' which listens to Click only, so this sync does not rewrite intDeliverNo.
			If Me.tbpDelivCompGreet.SelectedIndex = intDeliverNo - 1 Then
				Me.ckbDeliveryAuto.Checked = True
			Else
				Me.ckbDeliveryAuto.Checked = False
			End If

			'①送り状無し会社に関する処理（詳しくは非表示分！！）
			Dim myIndex As String = Me.tbpDelivCompGreet.SelectedIndex

			' The index is held in a String and compared as a number: tab indices 0 to 6 disable
			' the shipping method and company inputs, and index 7 onward enables them.
			If myIndex < 7 Then						'①送り状無し会社を選択したとき
				Me.lblShipMethod.Enabled = False
				Me.txtShipMethod.Enabled = False
				Me.lblShipCompany.Enabled = False
				Me.cmbShipCompany.Enabled = False
			Else                                                        '送り状有会社を選択したとき
				Me.lblShipMethod.Enabled = True
				Me.txtShipMethod.Enabled = True
				Me.lblShipCompany.Enabled = True
				Me.cmbShipCompany.Enabled = True
			End If
			'💀ここまでのために最大10項目のその他詳細は非表示でコントロールしています

			'②その他会社を捜査するとその他No.に対応した項目の配送方法、配送会社に委譲する。その他1,2,3の3つのみ対象　20151109✔
			intGetNo = Me.tbpDelivCompGreet.SelectedIndex + 1											'配送会社番号取得
			' intGetNo is the 1-based tab number; only the three "other" tab numbers fill the
			' shipping fields, and every other tab leaves their text as it was.
			Select Case intGetNo
				Case DELIVERY_OTHER1, DELIVERY_OTHER2, DELIVERY_OTHER3
					' Subtracting DELIVERY_FIRST_OTHER turns the tab number into the index used
					' for both otherShipMethodName and otherDeliveryName, so the two arrays must
					' stay aligned.
					intStandardNo = intGetNo - DELIVERY_FIRST_OTHER											'その他タブから標準会社に変換
					Me.txtShipMethod.Text = otherShipMethodName(intStandardNo)								'配送方法を配列からセット
					' The handler is detached while the company text is set so
					' cmbShipCompany_TextChanged does not react to this programmatic change, and
					' it is reattached right after.
					RemoveHandler Me.cmbShipCompany.TextChanged, AddressOf cmbShipCompany_TextChanged
					Me.cmbShipCompany.Text = otherDeliveryName(intStandardNo)							'配送会社を配列からセット
					AddHandler Me.cmbShipCompany.TextChanged, AddressOf cmbShipCompany_TextChanged
			End Select

		End Sub

		''' <summary>
		''' Accepts any text CDate can parse; the result is discarded, so only the exception
		''' matters. Empty text or text such as "abc" shows the error and sends focus back.
		''' </summary>
		Private Sub cmbRegular1_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRegular1.Validated
			' VALIDATEDイベントが発生すると使用する
			Try
				' Formatting as "HH:mm" and parsing again drops the seconds and the date part,
				' e.g. "9:05:30" becomes 09:05, but nothing is written back to the combo.
				Dim dtCheck As Date = CDate(Format(CDate(Me.cmbRegular1.Text), "HH:mm"))

			Catch ex As Exception
				MessageBox.Show("入力値は、時間形式で入力して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
				' Validated has already fired, so the entry still counts as validated; this only
				' returns the cursor to the field.
				Me.cmbRegular1.Focus()																'フォーカスをコントロールを移す

			End Try
		End Sub

		''' <summary>
		''' Same time check as cmbRegular1, applied to the second combo.
		''' </summary>
		Private Sub cmbRegular2_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRegular2.Validated
			' VALIDATEDイベントが発生すると使用する
			Try
				Dim dtCheck As Date = CDate(Format(CDate(Me.cmbRegular2.Text), "HH:mm"))

			Catch ex As Exception
				MessageBox.Show("入力値は、時間形式で入力して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Me.cmbRegular2.Focus()																'フォーカスをコントロールを移す

			End Try
		End Sub

		''' <summary>
		''' Same time check as cmbRegular1, applied to the third combo.
		''' </summary>
		Private Sub cmbRegular3_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbRegular3.Validated
			' VALIDATEDイベントが発生すると使用する
			Try
				Dim dtCheck As Date = CDate(Format(CDate(Me.cmbRegular3.Text), "HH:mm"))

			Catch ex As Exception
				MessageBox.Show("入力値は、時間形式で入力して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
				Me.cmbRegular3.Focus()																'フォーカスをコントロールを移す

			End Try
		End Sub

		''' <summary>
		''' Uses Click rather than CheckedChanged, so only user clicks change intDeliverNo; checking
		''' stores the current tab as a 1-based number, e.g. SelectedIndex 4 stores 5.
		''' </summary>
		Private Sub ckbDeliveryAuto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbDeliveryAuto.Click
			If ckbDeliveryAuto.Checked Then
				intDeliverNo = tbpDelivCompGreet.SelectedIndex + 1
			Else
				' Unchecking stores the 1-based tab number of tbpOther1, or 0 when that tab is not in
				' the control (IndexOf gives -1).
				intDeliverNo = tbpDelivCompGreet.TabPages.IndexOf(tbpOther1) + 1
			End If
		End Sub

		''' <summary>
		''' Empty text passes without checks. CLng throws for text such as "1a", which reaches the
		''' Catch, and it rounds decimals to a whole number before the comparison with
		''' MININUM_MAIL_CHECK_INTERVAL.
		''' </summary>
		Private Sub txtRegular_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtRegular.LostFocus
			If txtRegular.Text <> "" Then
				Try
					If CLng(txtRegular.Text) < MININUM_MAIL_CHECK_INTERVAL Then
						MessageBox.Show(String.Format("定期チェック間隔は、{0}分以上を入力して下さい。", MININUM_MAIL_CHECK_INTERVAL), "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
						Me.txtRegular.Focus()	'フォーカスをコントロールを移す
					End If
				Catch ex As Exception
					MessageBox.Show("定期チェック入力に誤りがあります。入力内容を見直して下さい。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
					Me.txtRegular.Focus()	'フォーカスをコントロールを移す
				End Try
			End If
		End Sub

#End Region

#Region "シングル　低額出品者チェック　✔"

		''' <summary>
		''' ckbHighUnderLimitNoIgnore can be changed only while ckbSecandPriceChk is checked;
		''' disabling it leaves its own checked state untouched.
		''' </summary>
		Private Sub ckbSecandPriceChk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbSecandPriceChk.CheckedChanged

			'低額最低値段一部無視チェック
			If ckbSecandPriceChk.Checked Then
				ckbHighUnderLimitNoIgnore.Enabled = True
			Else
				ckbHighUnderLimitNoIgnore.Enabled = False
			End If
		End Sub

		''' <summary>
		''' Unchecking clears the rate text as well as disabling the box, so no old rate stays
		''' behind.
		''' </summary>
		Private Sub ckbLimitRate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbLimitRate.CheckedChanged

			If ckbLimitRate.Checked Then
				txtLimitRate.Enabled = True
			Else
				txtLimitRate.Enabled = False
				txtLimitRate.Text = ""

			End If
		End Sub

		''' <summary>
		''' Same pattern as the limit rate: unchecking disables the purchase-price box and clears
		''' it.
		''' </summary>
		Private Sub ckbUnderPriceSiire_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUnderPriceSiire.CheckedChanged

			If chkUnderPriceSiire.Checked Then
				txtUnderPriceSiire.Enabled = True
			Else
				txtUnderPriceSiire.Enabled = False
				txtUnderPriceSiire.Text = ""
			End If
		End Sub

		''' <summary>
		''' Disabling the evaluation-limit combo keeps its text, unlike the rate boxes above.
		''' </summary>
		Private Sub ckbIgnoreBigShop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbIgnoreBigShop.CheckedChanged

			If ckbIgnoreBigShop.Checked Then
				cmbHightEvaluationLimit.Enabled = True
			Else
				cmbHightEvaluationLimit.Enabled = False

			End If
		End Sub

		''' <summary>
		''' Both branches write "70", so any value the user typed is replaced by "70" each time the
		''' box is toggled either way.
		''' </summary>
		Private Sub ckbIgnoreLowRating_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbIgnoreLowRating.CheckedChanged

			If ckbIgnoreLowRating.Checked Then
				cmbLowRatingLimit.Enabled = True
				cmbLowRatingLimit.Text = "70"
			Else
				cmbLowRatingLimit.Enabled = False
				cmbLowRatingLimit.Text = "70"

			End If
		End Sub

#End Region

#Region "FBAガード　OFF端数　非表示　OutPut OFF端数札の計算　✔"

		''' <summary>
		''' Shows the SMTP authentication dialog modally; Using disposes it once ShowDialog returns,
		''' and any error is both shown and written through ErrorLog.
		''' </summary>
		Private Sub BtnSMTPAuth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSMTPAuth.Click
			Try
				Using frmSMTP As New symeren.frmSMTPAuth
					frmSMTP.ShowDialog()
				End Using
			Catch ex As Exception
				MsgBox(ex.ToString)
				ErrorLog(ex.ToString, False)

			End Try
		End Sub

		''' <summary>
		''' Keeps chkOffP and chkOffEn exclusive. Unchecking chkOffEn here raises
		''' chkOffEn_CheckedChanged with chkOffP checked and chkOffEn cleared, which matches none of
		''' its branches, so control returns here and finishes disabling cmbEn.
		''' </summary>
		Private Sub chkOffP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOffP.CheckedChanged
			If chkOffP.Checked = True And chkOffEn.Checked = True Then
				cmbP.Enabled = True
				chkOffEn.Checked = False
				cmbEn.Text = "0"
				cmbEn.Enabled = False
			ElseIf chkOffP.Checked = True And chkOffEn.Checked = False Then
				chkOffP.Enabled = True
				cmbP.Enabled = True
				cmbEn.Text = "0"
				cmbEn.Enabled = False
			ElseIf chkOffP.Checked = False And chkOffEn.Checked = False Then
				cmbP.Text = "0"
				cmbP.Enabled = False
				cmbEn.Text = "0"
				cmbEn.Enabled = False
			End If
		End Sub
		''' <summary>
		''' Mirror of chkOffP_CheckedChanged with the roles swapped: the yen option wins and the
		''' percent combo is reset to "0" and disabled.
		''' </summary>
		Private Sub chkOffEn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOffEn.CheckedChanged
			If chkOffEn.Checked = True And chkOffP.Checked = True Then
				cmbEn.Enabled = True
				chkOffP.Checked = False
				cmbP.Text = "0"
				cmbP.Enabled = False
			ElseIf chkOffEn.Checked = True And chkOffP.Checked = False Then
				chkOffEn.Enabled = True
				cmbEn.Enabled = True
				cmbP.Text = "0"
				cmbP.Enabled = False
			ElseIf chkOffP.Checked = False And chkOffEn.Checked = False Then
				cmbP.Text = "0"
				cmbP.Enabled = False
				cmbEn.Text = "0"
				cmbEn.Enabled = False
			End If
		End Sub


		''' <summary>
		''' Same exclusive pattern for chkKaYen and chkKaPercent, with ComboBox2 as the value box
		''' that follows chkKaPercent.
		''' </summary>
		Private Sub chkKaYen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKaYen.CheckedChanged
			If chkKaYen.Checked = True And chkKaPercent.Checked = True Then
				cmbKaYen.Enabled = True
				chkKaPercent.Checked = False
				ComboBox2.Text = "0"
				ComboBox2.Enabled = False
			ElseIf chkKaYen.Checked = True And chkKaPercent.Checked = False Then
				chkKaYen.Enabled = True
				cmbKaYen.Enabled = True
				ComboBox2.Text = "0"
				ComboBox2.Enabled = False
			ElseIf chkKaPercent.Checked = False And chkKaYen.Checked = False Then
				ComboBox2.Text = "0"
				ComboBox2.Enabled = False
				cmbKaYen.Text = "0"
				cmbKaYen.Enabled = False
			End If
		End Sub

		''' <summary>
		''' Mirror of chkKaYen_CheckedChanged: checking the percent option clears chkKaYen, resets
		''' cmbKaYen to "0" and disables it.
		''' </summary>
		Private Sub chkKaPercent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkKaPercent.CheckedChanged
			If chkKaPercent.Checked = True And chkKaYen.Checked = True Then
				ComboBox2.Enabled = True
				chkKaYen.Checked = False
				cmbKaYen.Text = "0"
				cmbKaYen.Enabled = False
			ElseIf chkKaPercent.Checked = True And chkKaYen.Checked = False Then
				chkKaPercent.Enabled = True
				ComboBox2.Enabled = True
				cmbKaYen.Text = "0"
				cmbKaYen.Enabled = False
			ElseIf chkKaPercent.Checked = False And chkKaYen.Checked = False Then
				ComboBox2.Text = "0"
				ComboBox2.Enabled = False
				cmbKaYen.Text = "0"
				cmbKaYen.Enabled = False
			End If
		End Sub



#End Region

#Region "新大陸　出品者チェック　20150914"

		''' <summary>
		''' Appends the trimmed seller ID to a fixed query string and lets the shell open the URL in
		''' the default browser; an empty ID still opens the page with no seller. The Finally block
		''' resets the cursor on both success and failure.
		''' </summary>
		Private Sub btnSellerIDTest_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSellerIDTest.Click
			Dim strURl As String

			Try

				strURl = "http://www.amazon.co.jp/gp/aag/main?ie=UTF8&sshmPath=at-a-glance&isAmazonFulfilled=&marketplaceID=A1VC38T7YXB528&isCBA=&orderID=&asin=&seller="
				strURl += Me.txtSellerID.Text.Trim

				'ブラウザー起動　アマゾン出品ページを開く
				Diagnostics.Process.Start(strURl)

			Catch ex As Exception

				MsgBox(ex.ToString)
				ErrorLog(ex.ToString, False)

			Finally

				'**************************************************
				'カーソルをビジー状態から元に戻す
				'**************************************************
				Me.Cursor = Cursors.Default

			End Try
		End Sub

#End Region

#Region "メール_SMS送信"

		''' <summary>
		''' Unchecking disables the auto-send combo and clears its text.
		''' </summary>
		Private Sub ckbAutoSet_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbAutoSet.CheckedChanged
			If ckbAutoSet.Checked Then
				cmbAutoSend.Enabled = True
			Else
				cmbAutoSend.Enabled = False
				cmbAutoSend.Text = ""
			End If
		End Sub

		''' <summary>
		''' Checking is refused when the SMTP server or the mail address is empty, and the server is
		''' tested first, so only one message appears. Setting Checked to False re-enters this
		''' handler, whose Else branch disables and clears the mobile address fields before the
		''' message shows.
		''' </summary>
		Private Sub ckbSendKeitai_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckbSendKeitai.CheckedChanged
			'ページ「メール受信　アップデュート」から移設　20151112
			If ckbSendKeitai.Checked Then

				'送信サーバー　未入力→エラーメッセージ  20160817*****************************
				If Me.txtSMTPServer.Text = "" Then
					ckbSendKeitai.Checked = False
					MessageBox.Show("SMTPサーバが未入力です。先にサーバ情報を設定して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Exit Sub
				End If

				'メールアドレス　未入力エラー
				If txtMailAddress.Text = "" Then
					ckbSendKeitai.Checked = False
					MessageBox.Show("メールアドレスが未入力です。先にメールアドレス情報を設定して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Exit Sub
				End If
				'********************************************************************************************************

				Me.txtKeitaiMailAddress.Enabled = True
				Me.btnKSend.Enabled = True

			Else

				Me.txtKeitaiMailAddress.Enabled = False
				btnKSend.Enabled = False
				Me.txtKeitaiMailAddress.Text = ""
			End If

		End Sub

		''' <summary>
		''' Checks run in a fixed order: empty mobile address, POP3 ports 110 and 995, unsaved
		''' changes, and only then the send.
		''' </summary>
		Private Sub btnKSend_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnKSend.Click
			Dim strToAddress As String
			Try
				'入力チェック  携帯メールアドレス未入力　A（暫定）　-----------------
				If Me.txtKeitaiMailAddress.Text = "" Then
					MessageBox.Show("携帯アドレス入力に誤りがあります。再度入力して下さい。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If

				' The port is compared as trimmed text, so " 110 " is refused but "0110" is not.
				If txtSMTPPort.Text.Trim = "110" Then
					MessageBox.Show("ポート番号に110は指定できません。" & vbNewLine & vbNewLine & _
									"110はPOP3のポート番号です。" & vbNewLine & _
									"SMTPのポート番号を指定してください。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If
				If txtSMTPPort.Text.Trim = "995" Then
					MessageBox.Show("ポート番号に995は指定できません。" & vbNewLine & vbNewLine & _
									"995はPOP3のポート番号です。" & vbNewLine & _
									"SMTPのポート番号を指定してください。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If

				' The on-screen port, mobile address, mail address, account, password and server
				' must all equal the saved values; any difference asks the user to save first. The
				' mobile address is compared untrimmed, and CDbl throws for a non-numeric port,
				' which reaches the Catch.
				If Not (CDbl(Me.txtSMTPPort.Text.Trim) = Parameters.intB _
						And Me.txtKeitaiMailAddress.Text = dbEnvironment.Environment.OMobileMeilAddress1 _
						And Me.txtMailAddress.Text.Trim = dbEnvironment.Environment.MailAddress _
						And Me.txtAccount.Text.Trim = dbEnvironment.Environment.MailAccount _
						And Me.txtPassWd.Text.Trim = dbEnvironment.Environment.MailPassWd _
						And Me.txtSMTPServer.Text.Trim = dbEnvironment.Environment.SMTPServer) Then
					MessageBox.Show("メール設定を変更した場合は、" & vbNewLine & vbNewLine & _
									"保存してから送信テストをしてください。", "入力チェック", MessageBoxButtons.OK, MessageBoxIcon.Error)
					Exit Sub
				End If


				Dim strBody As String '本文
				strBody = "せど楽からの" & vbNewLine
				strBody += "テストメールです。" & vbNewLine & vbNewLine
				strBody += "アマゾンからの受注メール" & vbNewLine
				strBody += "を自動的に転送します。" & vbNewLine
				strBody += "日々の売上管理にご利用下さい。"


				' strToAddress is assigned only here, so failures raised before this line log an
				' empty recipient in the Catch.
				strToAddress = Me.txtKeitaiMailAddress.Text
				SendMail("せど楽からの確認メール", strBody, strToAddress)

				MessageBox.Show("メール送信を完了しました。受信結果を確認して下さい。", "処理完了", MessageBoxButtons.OK, MessageBoxIcon.Information)

			Catch ex As Exception
				' Searches the lowercased full exception text, inner details included, for known
				' server replies in order, and the first match wins; e.g. text containing "535
				' Authentication failed" selects the account hint.
				Dim strLogMsg As String = ""
				If ex.ToString.ToLower.IndexOf("535 authorization failed") >= 0 Then
					strLogMsg = "IDやパスワードに間違いがあるか、権限を止められている可能性があります。"
				ElseIf ex.ToString.ToLower.IndexOf("535 authentication failed") >= 0 Then
					strLogMsg = "IDやパスワードに間違いがあるか、アカウントが止められている可能性があります。"
				ElseIf ex.ToString.ToLower.IndexOf("553 authentication is required to send mail as") >= 0 Then
					strLogMsg = "認証方式が合ってない可能性があります。" & vbNewLine & "送信サーバー詳細設定を開き「SMTP認証が必要」にしてください。"
				ElseIf ex.ToString.ToLower.IndexOf("一定の時間を過ぎても") >= 0 Then
					strLogMsg = "ポート番号が間違っているか、セキュリティソフトに止められている可能性があります。"
				ElseIf ex.ToString.ToLower.IndexOf("remote hostname provided") >= 0 Then
					strLogMsg = "送信サーバーアドレスが間違っている可能性があります。"
				ElseIf ex.ToString.ToLower.IndexOf("this email address must be verified first before") >= 0 Then
					strLogMsg = "メールアドレスが間違っている可能性があります。"
				ElseIf ex.ToString.ToLower.IndexOf("521 smtp.mail.yahoo.co.jp closing transmission channel.  user is over the limit for messages allowed to be sent in a single day.") >= 0 Then
					'「SMTP.mail.yahoo.co.jp 521failed to connect」
					'521 smtp.mail.yahoo.co.jp closing transmission channel.  user is over the limit for messages allowed to be sent in a single day.
					strLogMsg = "1日に送信できるメール数を超えたため、アカウントを止められたようです。" & vbNewLine & "ヤフーに対して制限の解除を依頼、または交渉してください。"
				End If
				' With no match a generic hint is used; with a match the hint follows a "main
				' likely causes" header. ProcessError then gets the exception, this message and a
				' log line that names the recipient.
				If strLogMsg = "" Then
					strLogMsg = "メール送信に失敗しました。" & vbNewLine & "設定を見直すかセキュリティソフトを停止してください。"
				Else
					strLogMsg = "メール送信に失敗しました。" & vbNewLine & vbNewLine & _
								"想定される主な原因" & vbNewLine & strLogMsg
				End If
				ErrorHandler.ProcessError(ex, strLogMsg, "送信テストでエラー発生 " & strToAddress)
				Exit Sub
			End Try
		End Sub


#End Region

#Region "Cart 外部向け利益コントロール　20121102✔"
		''' <summary>
		''' Handles CheckStateChanged of the yen box and CheckedChanged of the percent box, choosing
		''' the branch by the sender's Name string. Checking yen while percent is checked clears
		''' percent, which re-enters this handler for the percent box, enables the yen combo and
		''' zeroes the percent combo. Assigning 0 to Text stores "0".
		''' </summary>
		Private Sub chbAmazonCartPercent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAmazonCartYen.CheckStateChanged, chkAmazonCartPercent.CheckedChanged
			If CType(sender, CheckBox).Name = "chkAmazonCartYen" Then
				'金額
				If chkAmazonCartYen.Checked = True And chkAmazonCartPercent.Checked = True Then
					chkAmazonCartPercent.Checked = False
					cmbAmazonCartPercent.Enabled = False
					cmbAmazonCartPercent.Text = 0
				ElseIf chkAmazonCartYen.Checked = True And chkAmazonCartPercent.Checked = False Then
					cmbAmazonCartYen.Enabled = True
					cmbAmazonCartPercent.Text = 0
					cmbAmazonCartPercent.Enabled = False
				ElseIf chkAmazonCartYen.Checked = False And chkAmazonCartPercent.Checked = False Then
					cmbAmazonCartYen.Enabled = False
					cmbAmazonCartPercent.Text = 0
					cmbAmazonCartPercent.Enabled = False
					cmbAmazonCartYen.Text = 0
				ElseIf chkAmazonCartYen.Checked = False And chkAmazonCartPercent.Checked = True Then
					cmbAmazonCartYen.Enabled = False
					cmbAmazonCartPercent.Enabled = True
					cmbAmazonCartYen.Text = 0
				End If
			Else
				'%
				If chkAmazonCartYen.Checked = True And chkAmazonCartPercent.Checked = True Then
					chkAmazonCartYen.Checked = False
					cmbAmazonCartYen.Enabled = False
					cmbAmazonCartYen.Text = 0
					cmbAmazonCartPercent.Enabled = True
				ElseIf chkAmazonCartYen.Checked = True And chkAmazonCartPercent.Checked = False Then
					chkAmazonCartYen.Checked = True
					cmbAmazonCartYen.Enabled = True
					cmbAmazonCartPercent.Text = 0
					cmbAmazonCartPercent.Enabled = False
				ElseIf chkAmazonCartYen.Checked = False And chkAmazonCartPercent.Checked = False Then
					cmbAmazonCartYen.Enabled = False
					cmbAmazonCartYen.Text = 0
					cmbAmazonCartPercent.Enabled = False
					cmbAmazonCartPercent.Text = 0
				ElseIf chkAmazonCartYen.Checked = False And chkAmazonCartPercent.Checked = True Then
					cmbAmazonCartYen.Enabled = False
					cmbAmazonCartYen.Text = 0
					cmbAmazonCartPercent.Enabled = True
				End If

			End If

		End Sub


		''' <summary>
		''' Same yen/percent exclusion as the Amazon cart handler, applied to the new-item cart
		''' checkboxes and combos.
		''' </summary>
		Private Sub chbCartNewPercent_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCartNewYen.CheckStateChanged, chkCartNewPercent.CheckedChanged
			If CType(sender, CheckBox).Name = "chkCartNewYen" Then
				'金額
				If chkCartNewYen.Checked = True And chkCartNewPercent.Checked = True Then
					chkCartNewPercent.Checked = False
					cmbCartNewPercent.Enabled = False
					cmbCartNewPercent.Text = 0
				ElseIf chkCartNewYen.Checked = True And chkCartNewPercent.Checked = False Then
					cmbCartNewYen.Enabled = True
					cmbCartNewPercent.Text = 0
					cmbCartNewPercent.Enabled = False
				ElseIf chkCartNewYen.Checked = False And chkCartNewPercent.Checked = False Then
					cmbCartNewYen.Enabled = False
					cmbCartNewPercent.Text = 0
					cmbCartNewPercent.Enabled = False
					cmbCartNewYen.Text = 0
				ElseIf chkCartNewYen.Checked = False And chkCartNewPercent.Checked = True Then
					cmbCartNewYen.Enabled = False
					cmbCartNewPercent.Enabled = True
					cmbCartNewYen.Text = 0
				End If
			Else
				'%
				If chkCartNewYen.Checked = True And chkCartNewPercent.Checked = True Then
					chkCartNewYen.Checked = False
					cmbCartNewYen.Enabled = False
					cmbCartNewYen.Text = 0
					cmbCartNewPercent.Enabled = True
				ElseIf chkCartNewYen.Checked = True And chkCartNewPercent.Checked = False Then
					chkCartNewYen.Checked = True
					cmbCartNewYen.Enabled = True
					cmbCartNewPercent.Text = 0
					cmbCartNewPercent.Enabled = False
				ElseIf chkCartNewYen.Checked = False And chkCartNewPercent.Checked = False Then
					cmbCartNewYen.Enabled = False
					cmbCartNewYen.Text = 0
					cmbCartNewPercent.Enabled = False
					cmbCartNewPercent.Text = 0
				ElseIf chkCartNewYen.Checked = False And chkCartNewPercent.Checked = True Then
					cmbCartNewYen.Enabled = False
					cmbCartNewYen.Text = 0
					cmbCartNewPercent.Enabled = True
				End If

			End If

		End Sub


		''' <summary>
		''' Same exclusion as the other cart handlers for the used-item cart boxes, except that here
		''' both checkboxes raise CheckedChanged.
		''' </summary>
		Private Sub chkUsedCartYen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUsedCartYen.CheckedChanged, chkUsedCartPercent.CheckedChanged

			If CType(sender, CheckBox).Name = "chkUsedCartYen" Then
				'金額
				If chkUsedCartYen.Checked = True And chkUsedCartPercent.Checked = True Then
					chkUsedCartPercent.Checked = False
					cmbUsedCartPercent.Enabled = False
					cmbUsedCartPercent.Text = 0
				ElseIf chkUsedCartYen.Checked = True And chkUsedCartPercent.Checked = False Then
					cmbUsedCartYen.Enabled = True
					cmbUsedCartPercent.Text = 0
					cmbUsedCartPercent.Enabled = False
				ElseIf chkUsedCartYen.Checked = False And chkUsedCartPercent.Checked = False Then
					cmbUsedCartYen.Enabled = False
					cmbUsedCartPercent.Text = 0
					cmbUsedCartPercent.Enabled = False
					cmbUsedCartYen.Text = 0
				ElseIf chkUsedCartYen.Checked = False And chkUsedCartPercent.Checked = True Then
					cmbUsedCartYen.Enabled = False
					cmbUsedCartPercent.Enabled = True
					cmbUsedCartYen.Text = 0
				End If
			Else
				If chkUsedCartYen.Checked = True And chkUsedCartPercent.Checked = True Then
					chkUsedCartYen.Checked = False
					cmbUsedCartYen.Enabled = False
					cmbUsedCartYen.Text = 0
					cmbUsedCartPercent.Enabled = True
				ElseIf chkUsedCartYen.Checked = True And chkUsedCartPercent.Checked = False Then
					chkUsedCartYen.Checked = True
					cmbUsedCartYen.Enabled = True
					cmbUsedCartPercent.Text = 0
					cmbUsedCartPercent.Enabled = False
				ElseIf chkUsedCartYen.Checked = False And chkUsedCartPercent.Checked = False Then
					cmbUsedCartYen.Enabled = False
					cmbUsedCartYen.Text = 0
					cmbUsedCartPercent.Enabled = False
					cmbUsedCartPercent.Text = 0
				ElseIf chkUsedCartYen.Checked = False And chkUsedCartPercent.Checked = True Then
					cmbUsedCartYen.Enabled = False
					cmbUsedCartYen.Text = 0
					cmbUsedCartPercent.Enabled = True
				End If
			End If
		End Sub

#End Region

	End Class
End Namespace
