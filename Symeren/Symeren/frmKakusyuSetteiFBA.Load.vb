' Fills a settings form, when it loads, from two sources: the shared Parameters object and the
' DataBase.dbEnvironment.Environment record. Where a stored value is empty, -1 or zero, it
' substitutes a default or leaves the control as designed. Several checkboxes are each paired with
' an input, and their CheckedChanged handlers enable or disable that input and clear it when
' unchecked. Assigning Checked during load raises those handlers whenever the value actually
' changes, so the load and the handlers interact. Closing the form drops the main form's reference
' to it.
Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    ' フィールドの定義

    ''' <summary>
    ''' 初期表示
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmEnvironment_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        'その他の文字を入れる
        If Parameters.ShipMethod = "" Then
            ' Tab captions fall back to the generic labels "その他1" to "その他3" when no shipping
            ' method name is stored; otherwise the stored name is shown as the caption.
            Me.tbpOther1.Text = "その他1"
        Else
            Me.tbpOther1.Text = Parameters.ShipMethod
        End If
        If Parameters.ShipMethod2 = "" Then
            Me.tbpOther2.Text = "その他2"
        Else
            Me.tbpOther2.Text = Parameters.ShipMethod2
        End If
        If Parameters.ShipMethod3 = "" Then
            Me.tbpOther3.Text = "その他3"
        Else
            Me.tbpOther3.Text = Parameters.ShipMethod3
        End If

        '一応全部のパラメータを使用せず、項目別に取得するように

        '' 1.採集FBA設定
        chkMWS.Checked = Parameters.isMWS
        chkTeikiReport.Checked = Parameters.isTeikiReport
        ' The stored number is used directly as a list index, so it must be -1 or within the
        ' combo's item count, or the assignment throws ArgumentOutOfRangeException.
        cmbTeikiReport.SelectedIndex = Parameters.TeikiReport
        chkSPAPI.Checked = Parameters.isSPAPI
        txtSellerID.Text = Parameters.SellerID

        txtUserID.Text = Parameters.UserID
        txtPasswordID.Text = Parameters.PasswordID

        ' A port of -1 means no port is stored; 110, the standard POP3 port, is shown in its
        ' place.
        If Parameters.PopPort = -1 Then
            txtPopPort.Text = "110"
        Else
            ' Assigns a number to a Text property, which relies on implicit conversion to a
            ' string.
            txtPopPort.Text = Parameters.PopPort
        End If
        chkSmtpUseSsl.Checked = Parameters.SmtpUseSsl
        chkPopUseSsl.Checked = Parameters.PopUseSsl

        txtRefreshToken.Text = Parameters.SpApiRefreshToken

        With DataBase.dbEnvironment.Environment
            ' メール設定の表示
            txtAccount.Text = .MailAccount                                                ' アカウント
            txtPassWd.Text = .MailPassWd                                                  ' パスワード
            txtMailAddress.Text = .MailAddress                                            ' メールアドレス 個別ではこれしか使わないかも
            txtSMTPServer.Text = .SMTPServer                                              ' SMTPメールサーバ
            txtPOPServer.Text = .POPServer                                                ' POPメールサーバ
            chbRegular.Checked = .MailCheckFlg01                                          ' 一定時間毎に受信
            ' An interval of 0 counts as unset and leaves the textbox untouched.
            If .MailCheckInterval <> 0 Then
                txtRegular.Text = .MailCheckInterval                                      ' 間隔
            End If
            chbRegular1.Checked = .MailCheckFlg02                                         ' 設定時刻毎に受信１
            ' When checked, the stored time is shown in the culture's short time format. Otherwise
            ' the first list entry is selected, which requires the combo to hold at least one
            ' item.
            If chbRegular1.Checked Then cmbRegular1.Text = .MailCheckTime02.ToShortTimeString Else cmbRegular1.SelectedIndex = 0 ' 設定時刻１
            chbRegular2.Checked = .MailCheckFlg03                                         ' 設定時刻毎に受信２
            If chbRegular2.Checked Then cmbRegular2.Text = .MailCheckTime03.ToShortTimeString Else cmbRegular2.SelectedIndex = 0 ' 設定時刻２
            chbRegular3.Checked = .MailCheckFlg04                                         ' 設定時刻毎に受信３
            If chbRegular3.Checked Then cmbRegular3.Text = .MailCheckTime04.ToShortTimeString Else cmbRegular3.SelectedIndex = 0 ' 設定時刻３

            ' 自動受注処理
            ckbAutoSet.Checked = .OOrderProcAutoFlg                                       ' 自動処理使用 False:使用しない　True:使用する
            ' The raw state code is written first. The Select below then replaces the text with a
            ' readable label for codes "1" to "3"; any other code keeps the raw text.
            cmbAutoSend.SelectedText = .OOrderProcState                                   ' 設定受注処理 ０．受注のみ -->　印刷 --> メール送信
            Select Case .OOrderProcState
                Case "1"
                    cmbAutoSend.Text = "１．受注 --> ２．納品書印刷 --> ３．受注メール送信"
                Case "2"
                    cmbAutoSend.Text = "１．受注 --> ２．納品書印刷"
                Case "3"
                    cmbAutoSend.Text = "１．受注 --> ２．受注メール送信"
            End Select

            '  送信メール
            txtSigName.Text = .MailSigneture                            ' サイン
            txtOConfGreet1.Text = .OrderConfirmNewGreeting         ' 受注メール挨拶文1
            ' 配送方法
            txtDeliveryGreeting.Text = .DeliveryGreeting                ' 配送方法共通挨拶文
            txtYamato.Text = .DeliveryYamato                            ' 配送文章ヤマト
            txtSagawa.Text = .DeliverySagawa                            ' 配送文章佐川
            txtSash.Text = .DeliverySashi                               ' 日本郵便　レターパック
            txtYuPack.Text = .DeliveryYupack                            ' 日本郵便　ゆうパック
            txt500.Text = .DeliveryExpress500                           ' レターパック、速達など
            txtClickPost.Text = .DeliveryClickPost                      ' クリックポスト
            txtYuPacket.Text = .DeliveryYuPacket                        ' ゆうパケット
            txtOther1.Text = .DeliveryOther1                            ' その他
            txtOther2.Text = .DeliveryOther2                            ' その他
            txtOther3.Text = .DeliveryOther3                            ' その他
            ' CInt throws if the stored default delivery value cannot be converted to an integer.
            intDeliverNo = CInt(.DeliveryMailDefault)            ' 配送方法の初期値

            ' 発注データ取込み
            Select Case .JudgeNoStock
                ' Codes 1 to 6 each select one radio button; any other value leaves the group as
                ' designed.
                Case 1 : Me.rdbStockJudg1.Checked = True
                Case 2 : Me.rdbStockJudg2.Checked = True
                Case 3 : Me.rdbStockJudg3.Checked = True
                Case 4 : Me.rdbStockJudg4.Checked = True
                Case 5 : Me.rdbStockJudg5.Checked = True
                Case 6 : Me.rdbStockJudg6.Checked = True
            End Select

            ' 見積設定
            ' 見積価格(Ｃ列)下限額より高い場合
            If .CPUnderPrice > 0 Then Me.txtUnderPrice.Text = .CPUnderPrice Else Me.txtUnderPrice.Text = 0
            '２番目設定
            ckbSecandPriceChk.Checked = .CPSecandPriceChkFlg
            '最低額のみを扱うフラグ
            ckbIgnoreBeginne.Checked = .CPIgnoreBeginneFlg
            ' 1個のみ扱う場合の高額ランク基準価格 単位　円
            If cmbHightEvaluationLimit.Text = "" Then
                cmbHightEvaluationLimit.Text = "300000"
            End If
            ' 1個のみ扱う場合の価格
            If IsNumeric(.CPOnlyOnePrice) Then
                cmbOnlyOnePrice.Text = .CPOnlyOnePrice
            Else
                cmbOnlyOnePrice.Text = "1000" '②必要分（初期値：1000単位あたりでやった場合：1000-1=999円）
            End If

            '中古上代価格決定
            If .StoreJudge01 <> 0 Then txtUsedNew.Text = .StoreJudge01
            If .StoreJudge02 <> 0 Then txtUsedVeryGood.Text = .StoreJudge02
            If .StoreJudge03 <> 0 Then txtUsedGood.Text = .StoreJudge03
            If .StoreJudge04 <> 0 Then txtUsedFunny.Text = .StoreJudge04
            ' Unlike its neighbours, the new-item threshold comes from Parameters rather than from
            ' the environment record.
            If Parameters.NewCompare <> 0 Then txtNew.Text = Parameters.NewCompare
            If .StoreJudge06 <> 0 Then txtCollectNew.Text = .StoreJudge06
            If .StoreJudge07 <> 0 Then txtCollectVeryGood.Text = .StoreJudge07
            If .StoreJudge08 <> 0 Then txtCollectGood.Text = .StoreJudge08
            If .StoreJudge09 <> 0 Then txtCollectFunny.Text = .StoreJudge09
            If .StoreJudge10 <> 0 Then txtReSell.Text = .StoreJudge10

            ' ２番手
            If .CPCondition4 = 1 Then
                Me.cmbCondition2.Text = "最安値"
            ElseIf .CPCondition4 = 2 Then
                Me.cmbCondition2.Text = "２番手"
            End If

            ' Match codes 0 to 3 each select one radio button; other values select none.
            Select Case .CPConditionMatch4
                Case 0 : rdbMatchTyukoSinpin.Checked = True
                Case 1 : rdbMatchVeryGood.Checked = True
                Case 2 : rdbMatchGood.Checked = True
                Case 3 : rdbMatchCondition.Checked = True
            End Select

            ' 商品が出てから無条件で出品する期間
            If .CPUnconditionalPeriod = -1 Then
                cmbExhibitMonth.Text = ""
            Else
                cmbExhibitMonth.Text = .CPUnconditionalPeriod
            End If

            '価格改定実施期間
            If Parameters.DeadlineMonthCompetitivePricing = -1 Then
                cmbDeadlineMonthCompetitivePricing.Text = 3
            Else
                cmbDeadlineMonthCompetitivePricing.Text = Parameters.DeadlineMonthCompetitivePricing
            End If

            ' 出荷設定
            ' 配送指示書
            rdbOneSheetPrint.Checked = .OSMargePrint
            rdbSeparatePrint.Checked = .OSLabelPrintFlg
            ' Sheet count 100 selects the mail-sheet option, and 8, 10 and 12 select the matching
            ' sheet counts. Any other count selects no radio button.
            Select Case .OSLabelPrintSheet
                Case = 100
                    Me.rdbYuMailSheet.Checked = True
                Case = 8
                    Me.rdb8Sheet.Checked = True
                Case = 10
                    Me.rdb10Sheet.Checked = True
                Case = 12
                    Me.rdb12Sheet.Checked = True
            End Select

            ckbSeparatePrint.Checked = .OSMultiOrder
            ' メール定型文
            txtOrderSheetAgree.Text = .OSGreeting
            txtOrderSheetSig.Text = .OSSheetSigneture

            ' コメント
            ckbComment.Checked = .OCommentFlg
            txtComment.Text = .OComment

            'SKU
            ckbSKU.Checked = .OSKUFlg
            cmbSKU.Text = .OSKUPrefix

            '海外販売
            If .OOverSeaSelect <> Nothing Then
                Select Case .OOverSeaSelect
                    Case 11
                        cmbOverSeaDeliv.Text = "１１　国内発送のみ配送可"
                    Case 12
                        cmbOverSeaDeliv.Text = "１２　アジア全域に配送可"
                    Case 13
                        cmbOverSeaDeliv.Text = "１３　アジア、北米、ヨーロッパ全域に配送可"
                    Case 14
                        cmbOverSeaDeliv.Text = "１４　海外全域に配送可"
                End Select
            End If
            ' 買取限度額
            If .Condition = 0 Then
                cmbCondition.SelectedItem = 2
            Else
                Select Case .Condition
                    Case 1 : cmbCondition.SelectedIndex = 0
                    Case 2 : cmbCondition.SelectedIndex = 1
                    Case 3 : cmbCondition.SelectedIndex = 2
                    Case 4 : cmbCondition.SelectedIndex = 3
                    Case 5 : cmbCondition.SelectedIndex = 4
                    Case 6 : cmbCondition.SelectedIndex = 5
                    Case 7 : cmbCondition.SelectedIndex = 6
                    Case 8 : cmbCondition.SelectedIndex = 7
                    Case 10 : cmbCondition.SelectedIndex = 8
                    Case 11 : cmbCondition.SelectedIndex = 9
                    Case Else : cmbCondition.SelectedIndex = 3
                End Select
            End If
            ' 買取下限価格
            txtLowPrince.Text = .BuyPrice                        ' 買取下限価格

            ' モバイル携帯アドレス
            ckbSendKeitai.Checked = .OMobileMailSend
            txtKeitaiMailAddress.Text = .OMobileMeilAddress1

            ' 制限レート
            ckbLimitRate.Checked = .isLimitRate ' 制限レートに入れるかどうか
            ' The rate is shown only while the flag is on; otherwise the box is emptied so no
            ' stale value remains.
            If ckbLimitRate.Checked = True Then
                txtLimitRate.Text = .LimitRate '設定値を入れる
            Else
                txtLimitRate.Text = ""    'そうでなければ破棄
            End If

            'テレコンのフラグ設定時に入力項目を非表示にする
            Call Me.chkFbaOnly_CheckedChanged(sender, e)

        End With

    End Sub
    ''' <summary>
    ''' Quit
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnQuit_Click(sender As Object, e As EventArgs) Handles btnQuit.Click
        ' Close raises FormClosed, where the main form's reference is cleared. Any exception is
        ' shown to the user and also written to the error log.
        Try
            '終了（Dispose 含む）
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString(), False)
        End Try
    End Sub
    ''' <summary>
    ''' 終了処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmKakusyuSettei_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the main form's reference so it no longer points at this closed instance; the
        ' null check covers the case where no main form is set.
        If Not MainFrm Is Nothing Then
            MainFrm.KakusyuSetteiFBA = Nothing
        End If
    End Sub
    ''' <summary>
    ''' 定期チェック為の時間（Ｈ）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chbRegular_CheckedChanged(sender As Object, e As EventArgs) Handles chbRegular.CheckedChanged
        ' Interval-based checking is editable only while its checkbox is ticked.
        If chbRegular.Checked = True Then
            txtRegular.Enabled = True
        Else
            txtRegular.Enabled = False
            ' Unticking discards the interval text, so a value typed earlier is not kept.
            txtRegular.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' 定期チェック為の時間（設定時刻1）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chbRegular1_CheckedChanged(sender As Object, e As EventArgs) Handles chbRegular1.CheckedChanged
        ' The same enable-and-clear rule applies to each scheduled time combo.
        If chbRegular1.Checked = True Then
            cmbRegular1.Enabled = True
        Else
            cmbRegular1.Enabled = False
            ' Clearing the text here means that at load an unticked box still ends with index 0,
            ' because the load selects index 0 after setting Checked.
            cmbRegular1.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' 定期チェック為の時間（設定時刻2）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chbRegular2_CheckedChanged(sender As Object, e As EventArgs) Handles chbRegular2.CheckedChanged
        If chbRegular2.Checked = True Then
            cmbRegular2.Enabled = True
        Else
            cmbRegular2.Enabled = False
            cmbRegular2.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' 定期チェック為の時間（設定時刻3）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chbRegular3_CheckedChanged(sender As Object, e As EventArgs) Handles chbRegular3.CheckedChanged
        If chbRegular3.Checked = True Then
            cmbRegular3.Enabled = True
        Else
            cmbRegular3.Enabled = False
            cmbRegular3.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' コメントのチェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ckbComment_CheckedChanged(sender As Object, e As EventArgs) Handles ckbComment.CheckedChanged
        ' The comment text is editable only while the comment flag is ticked; unticking erases it.
        If ckbComment.Checked Then
            txtComment.Enabled = True
        Else
            txtComment.Enabled = False
            txtComment.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Field　SKU　Generatorのチェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ckbSKU_CheckedChanged(sender As Object, e As EventArgs) Handles ckbSKU.CheckedChanged
        ' Unticking resets the prefix to the first list entry before disabling the combo, which
        ' requires at least one item.
        If ckbSKU.Checked = True Then
            cmbSKU.Enabled = True
        Else
            cmbSKU.SelectedIndex = 0
            cmbSKU.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' KWF等で文字列中に一重引用符が入る為対応
    ''' </summary>
    ''' <param name="Input">評価文字列</param>
    ''' <returns>変換後の文字列</returns>
    ''' <remarks></remarks>
    Private Function Comma(ByVal Input As String) As String
        ' Doubles every single quote so the text can be embedded in a single-quoted string
        ' literal. For example, "Tom's" becomes "Tom''s". Start 1 keeps the whole string, and
        ' count -1 replaces every occurrence.
        Return Replace(Input, "'", "''", 1, -1, CompareMethod.Text)
    End Function
End Class
End Namespace
