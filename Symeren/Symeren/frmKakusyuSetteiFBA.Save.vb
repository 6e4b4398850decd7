' Saves the settings form: each control's value is copied into the shared Parameters object, into
' UtilSymeren's static copies and into the DataBase.dbEnvironment record. The SP-API refresh token
' is handled first, and is written straight to the Password table when it changed or when an
' earlier write failed. Pricing, shipping and order settings follow in a fixed order. The mail and
' order settings are then stored through ev.Save() and dbEnvironment.Update(). Last, the
' mail-check schedule row and MainFrm.Timer are rebuilt from the stored flags. isRefTokenUnsaved
' is Shared, so a failed token write is retried on a later save, even from another form instance.
Option Explicit On


Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports VBReport
Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form
#Region "保存ボタン"

    ' True while a refresh token is in use that the Password row has not stored yet, so the next
    ' save writes it again.
    Private Shared isRefTokenUnsaved As Boolean

    ''' <summary>
    ''' A Nothing sender runs the same save silently: there is no tab rename, message box, main-form
    ''' notice or operation log. Any exception thrown by an unguarded CInt or CDbl stops the save
    ''' where it occurs. Values already assigned to Parameters stay in memory, but ev.Save() and the
    ''' timer rebuild do not run.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try
            ' The Finally block resets the cursor, including after the Exit Sub in the mail
            ' interval check.
            Me.Cursor = Cursors.WaitCursor

            lblWarning.Visible = False
            Parameters.isSPAPI = chkSPAPI.Checked
            ' A token that differs from the stored one and has not passed the test (isTestPass
            ' False) turns SP-API off. For example, with stored "A", typed "B" and no passed test,
            ' isSPAPI and the checkbox become False. The token "B" is still stored below.
            If Parameters.SpApiRefreshToken <> txtRefreshToken.Text AndAlso isTestPass = False Then
                Parameters.isTestNotPass = True
                Parameters.isSPAPI = False
                chkSPAPI.Checked = False
            Else
                Parameters.isTestNotPass = False
            End If
            ' An empty text box clears both the token and the OAuth flag. A non-empty one sets the
            ' flag to True.
            If txtRefreshToken.Text <> "" Then
                Parameters.SpApiRefreshToken = txtRefreshToken.Text
                Parameters.SpApiOAuthFlag = True
            Else
                Parameters.SpApiRefreshToken = ""
                Parameters.SpApiOAuthFlag = False
            End If
            Try
                'SP-APIトークンの再取得時更新
                If Parameters.SpApiRefreshToken <> "" And (Parameters.SpApiRefreshToken <> UtilSymeren.SpApiRefreshToken Or isRefTokenUnsaved) Then
                    ' The flag is cleared before the writes, so only a failure in this attempt
                    ' sets it again.
                    isRefTokenUnsaved = False

                    ' Single quotes are doubled so the token stays inside the SQL string literal.
                    ' A negative WriteDBRam result is logged, the save carries on, and the next save
                    ' writes the token again.
                    If UtilSymeren.WriteDBRam("UPDATE Password SET RefToken = '" & Parameters.SpApiRefreshToken.Replace("'", "''") & "', RefTokenUpDateTime = '" & DateTime.Now.ToString("yyyy/MM/dd HH:mm:ss") & "',[Message] = REPLACE([Message],'リフレッシュトークンが期限切れとなります。せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。','') WHERE PasswordID='" & Parameters.PasswordID & "'") < 0 Then
                        UtilSymeren.ErrorLog("リフレッシュトーン再取得時の更新に失敗しました。", False)
                        isRefTokenUnsaved = True
                    End If
                    ' This second update only removes another warning text from the Message
                    ' column. A failure here is logged but does not set the retry flag, so this
                    ' cleanup is not repeated on the next save.
                    If UtilSymeren.WriteDBRam("UPDATE Password SET [Message] = REPLACE([Message],';リフレッシュトークンの有効期限切れ、またはAmazon障害の可能性があります。リフレッシュトークンの再取得は、せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。Amazon障害の可能性がある場合は、しばらくしてからお試しください。','') WHERE PasswordID='" & Parameters.PasswordID & "'") < 0 Then
                        UtilSymeren.ErrorLog("トークンエラー対策メッセージの更新に失敗しました。", False)
                    End If
                End If
            Catch ex As Exception
                ' A failure in the token update is reported here, and the remaining settings are
                ' still saved; the next save writes the token again.
                isRefTokenUnsaved = True
                ErrorHandler.ProcessError(ex, String.Empty, System.Reflection.MethodInfo.GetCurrentMethod.Name + "リフレッシュトーン再取得時の更新に失敗")
            End Try
            UtilSymeren.SpApiOAuthFlag = Parameters.SpApiOAuthFlag
            UtilSymeren.SpApiRefreshToken = Parameters.SpApiRefreshToken

            Parameters.strA = cmbSend.SelectedItem

            ' IsNumeric accepts values such as "25.5", which CInt rounds to 26. A number beyond
            ' the Integer range makes CInt throw, and the outer Catch handles it. For non-numeric
            ' text the SSL checkbox picks the fallback port.
            If IsNumeric(txtSMTPPort.Text.Trim) Then
                Parameters.intB = CInt(txtSMTPPort.Text.Trim)
            Else
                If chkSmtpUseSsl.Checked = True Then
                    Parameters.intB = 465   'すべての SSL (465)
                Else
                    Parameters.intB = 25    'なし
                End If
            End If

            ' This uses the same fallback rule as the SMTP port, with 995 and 110 as the POP
            ' defaults.
            If IsNumeric(txtPopPort.Text.Trim) Then
                Parameters.PopPort = CInt(txtPopPort.Text.Trim)
            Else
                If chkPopUseSsl.Checked = True Then
                    Parameters.PopPort = 995    '995 (POP3 over SSL)
                Else
                    Parameters.PopPort = 110  '110 (POP3 over TLS)
                End If
            End If

            Parameters.SmtpUseSsl = chkSmtpUseSsl.Checked
            Parameters.PopUseSsl = chkPopUseSsl.Checked

            ' When the box is checked but the combo text is not numeric, neither branch runs and
            ' strD keeps its previous value. For example, checked with "abc" leaves strD as it
            ' was, while unchecked always gives "0".
            If chkOffP.Checked = True And IsNumeric(cmbP.Text) = True Then
                Parameters.strD = cmbP.Text
            ElseIf chkOffP.Checked = False Then
                Parameters.strD = "0"
            End If

            ' This has the same three cases as strD. Here the combo text is converted implicitly
            ' to intC.
            If chkOffEn.Checked = True And IsNumeric(cmbEn.Text) = True Then
                Parameters.intC = cmbEn.Text
            ElseIf chkOffEn.Checked = False Then
                Parameters.intC = 0
            End If

            Parameters.bolD = chkOffP.Checked
            Parameters.bolE = chkOffEn.Checked

            Parameters.isUpConditionOnly = chkUpConditionOnly.Checked   '1+条件だけ更新
            ' An empty selection gives CInt(Nothing), which is 0.
            Parameters.UpConditionOnlyPercent = CInt(cmbUpConditionOnlyPercent.SelectedItem)      '1+条件だけ更新閾値
            Parameters.isDownConditionOnly = chkDownConditionOnly.Checked '1-条件だけ更新

            'せど楽価格下げ幅
            If chkKaYen.Checked = True Then
                Parameters.isKaYen = True
                Parameters.KaYen = CInt(cmbKaYen.Text.Trim)
                Parameters.KaPercent = 0
            Else
                Parameters.isKaYen = False
                Parameters.KaPercent = ComboBox2.Text.Trim
                Parameters.KaYen = 0
            End If

            Parameters.isRyosyusyo = chkRyosyusyo.Checked
            Parameters.Ryosyusyo = txtRyosyusyo.Text
            Parameters.Nohinsho = txtNohinsho.Text
            Parameters.OrderMailTitle = txtOrderMailTitle.Text
            Parameters.ShippingMailTitle = txtShippingMailTitle.Text

            Parameters.NohinshoSize = cmbNohinsyoSize.SelectedItem
            Parameters.NohinshoMarginTop = 10
            Parameters.NohinshoMarginLeft = 10

            Parameters.isMWS = chkMWS.Checked
            Parameters.isTeikiReport = chkTeikiReport.Checked
            Parameters.NohinshoType = cmbNohinsyoType.SelectedItem

            Parameters.PickingIndex = cmbPickingIndex.SelectedItem
            Parameters.PickingTanaWidth = Convert.ToInt32(nmcPickingTanaWidth.Value)


            '２．設定

            If IsNumeric(txtFBALowPrice.Text.Trim) = True Then
                Parameters.FBALowPrice = CInt(txtFBALowPrice.Text.Trim)
            Else
                Parameters.FBALowPrice = 0
            End If
            If IsNumeric(txtLowMarketPrice.Text.Trim) = True Then
                Parameters.MarketPlacePrimeLowPrice = CInt(txtLowMarketPrice.Text.Trim)
            Else
                Parameters.MarketPlacePrimeLowPrice = 0
            End If
            Parameters.isCartNotPriceChange = chkCartNotPriceChange.Checked
            Parameters.isUsedCartYen = chkUsedCartYen.Checked
            Parameters.isUsedCartPercent = chkUsedCartPercent.Checked
            ' The cart amounts below have no IsNumeric guard. Empty or non-numeric combo text
            ' throws, and the rest of the save is abandoned.
            Parameters.UsedCartYen = CInt(cmbUsedCartYen.Text.Trim)
            Parameters.UsedCartPercent = CDbl(cmbUsedCartPercent.Text.Trim)


            Parameters.isNewCartYen = chkCartNewYen.Checked             '新品カート
            Parameters.isNewCartPercent = chkCartNewPercent.Checked
            Parameters.NewCartYen = CInt(cmbCartNewYen.Text.Trim)
            Parameters.NewCartPercent = CDbl(cmbCartNewPercent.Text.Trim)

            Parameters.isAmazonCartYen = chkAmazonCartYen.Checked
            Parameters.isAmazonCartPercent = chkAmazonCartPercent.Checked
            Parameters.AmazonCartYen = CInt(cmbAmazonCartYen.Text.Trim)
            Parameters.AmazonCartPercent = CDbl(cmbAmazonCartPercent.Text.Trim)

            '送料設定2019/05
            If IsNumeric(txtSouryouBook.Text.Trim) = True Then
                Parameters.SouryouBook = CInt(txtSouryouBook.Text.Trim)
            Else
                Parameters.SouryouBook = 257
            End If

            If IsNumeric(txtSouryouMusic.Text.Trim) = True Then
                Parameters.SouryouMusic = CInt(txtSouryouMusic.Text.Trim)
            Else
                Parameters.SouryouMusic = 350
            End If

            If IsNumeric(txtSouryouDVD.Text.Trim) = True Then
                Parameters.SouryouDVD = CInt(txtSouryouDVD.Text.Trim)
            Else
                Parameters.SouryouDVD = 350
            End If

            If IsNumeric(txtSouryouVideo.Text.Trim) = True Then
                Parameters.SouryouVideo = CInt(txtSouryouVideo.Text.Trim)
            Else
                Parameters.SouryouVideo = 391
            End If

            If IsNumeric(txtSouryouOther.Text.Trim) = True Then
                Parameters.SouryouOther = CInt(txtSouryouOther.Text.Trim)
            Else
                Parameters.SouryouOther = 340
            End If
            ' Only the book, music, DVD and video fees are copied to UtilSymeren here.
            UtilSymeren.SouryouBook = Parameters.SouryouBook
            UtilSymeren.SouryouMusic = Parameters.SouryouMusic
            UtilSymeren.SouryouDVD = Parameters.SouryouDVD
            UtilSymeren.SouryouVideo = Parameters.SouryouVideo

            Parameters.isSinpinNotPriceChange = chkSinpinNotPriceChange.Checked
            Parameters.isHoboSinpinNotPriceChange = chkHoboSinpinNotPriceChange.Checked
            ' CheckState (Unchecked 0, Checked 1, Indeterminate 2) is converted implicitly to the
            ' type of each Parameters member. The two limit combos that follow are converted with
            ' CInt and are not guarded.
            Parameters.isBigShop = ckbIgnoreBigShop.CheckState
            Parameters.HightEvaluationLimit = CInt(cmbHightEvaluationLimit.Text.Trim)
            Parameters.isLowRating = ckbIgnoreLowRating.CheckState
            Parameters.LowRatingLimit = CInt(cmbLowRatingLimit.Text.Trim)
            Parameters.isHighUnderLimitNoIgnore = ckbHighUnderLimitNoIgnore.CheckState

            ' Slots 0 to 2 of otherShipMethodName and otherDeliveryName are read, so each array
            ' needs at least three elements.
            Parameters.ShipMethod = otherShipMethodName(0).Trim
            Parameters.ShipCompany = otherDeliveryName(0).Trim

            Parameters.ShipMethod2 = otherShipMethodName(1).Trim
            Parameters.ShipCompany2 = otherDeliveryName(1).Trim

            Parameters.ShipMethod3 = otherShipMethodName(2).Trim
            Parameters.ShipCompany3 = otherDeliveryName(2).Trim


            Parameters.isLabelPhonePrint = ckbPhonePrint.Checked

            Parameters.DangerousFeed = ckbDangerousFeed.CheckState
            Parameters.SupplierDeclaredDGHZRegulation = cmbSupplierDeclaredDGHZRegulation.Text.Trim

            Parameters.BoosterLevel = cmbBoosterLevel.Text

            Parameters.SyuppinShipGroup = cmbShipGroup.Text

            ' The three texts map to 0, 1 and 2. Any other selection leaves AmazonIgnore
            ' unchanged.
            If cmbAmazonIgnore.SelectedItem = "除外しない" Then
                Parameters.AmazonIgnore = 0
            ElseIf cmbAmazonIgnore.SelectedItem = "除外する" Then
                Parameters.AmazonIgnore = 1
            ElseIf cmbAmazonIgnore.SelectedItem = "ランク上位なら除外" Then
                Parameters.AmazonIgnore = 2
            End If
            '-----------------------------------------------------
            '3.受注関連設定の保存
            '
            Dim ev As DataBase.dbEnvironment = DataBase.dbEnvironment.Environment


            ' The text boxes are trimmed in place, so the form shows exactly the text that is
            ' stored.
            txtAccount.Text() = txtAccount.Text().Trim()
            txtMailAddress.Text() = txtMailAddress.Text().Trim()
            txtSMTPServer.Text() = txtSMTPServer.Text().Trim()
            txtPOPServer.Text() = txtPOPServer.Text().Trim()

            ev.MailAccount = txtAccount.Text
            ' Only the mail password is passed through UtilSymeren.EncryptString before storage.
            ev.MailPassWd = UtilSymeren.EncryptString(txtPassWd.Text)
            ev.MailAddress = txtMailAddress.Text
            ev.SMTPServer = txtSMTPServer.Text
            ev.POPServer = txtPOPServer.Text

            ev.MailCheckFlg01 = chbRegular.Checked
            ' Empty text leaves MailCheckInterval unchanged. Whitespace-only text shows the
            ' warning and exits before ev.Save(), while the Parameters values set above stay in
            ' memory.
            If txtRegular.Text <> "" Then
                If Trim(txtRegular.Text) <> "" Then
                    ev.MailCheckInterval = txtRegular.Text
                Else
                    '必要な項目に入力されていない
                    MessageBox.Show("【受注関係１】の定期チェック時間を設定して下さい。", "エラーチェック", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
            ev.MailCheckFlg02 = chbRegular1.Checked

            ' A valid time is wrapped in # marks, so "7:30" is stored as "#7:30#". When the box is
            ' unchecked or the text is not a date, midnight is stored. The same rule applies to
            ' the two slots below.
            If chbRegular1.Checked = True And IsDate(cmbRegular1.Text) = True Then
                ev.MailCheckTime02 = "#" & cmbRegular1.Text.Trim & "#"
            Else
                ev.MailCheckTime02 = "#0:00:00 AM#"
            End If
            ev.MailCheckFlg03 = chbRegular2.Checked

            If chbRegular2.Checked = True And IsDate(cmbRegular2.Text) = True Then
                ev.MailCheckTime03 = "#" & cmbRegular2.Text.Trim & "#"
            Else
                ev.MailCheckTime03 = "#0:00:00 AM#"
            End If

            ev.MailCheckFlg04 = chbRegular3.Checked

            If chbRegular3.Checked = True And IsDate(cmbRegular3.Text) = True Then
                ev.MailCheckTime04 = "#" & cmbRegular3.Text.Trim & "#"
            Else
                ev.MailCheckTime04 = "#0:00:00 AM#"
            End If
            ' The signature, greeting and delivery texts pass through Comma before storage.
            ' OComment and the mobile address are stored as typed.
            ev.MailSigneture = Comma(txtSigName.Text)

            ev.OrderConfirmNewGreeting = Comma(txtOConfGreet1.Text)
            '発送通知メールの挨拶
            ev.DeliveryGreeting = Comma(txtDeliveryGreeting.Text)

            ev.DeliveryYamato = Comma(txtYamato.Text)
            ev.DeliverySagawa = Comma(txtSagawa.Text)
            ev.DeliverySashi = Comma(txtSash.Text)
            ev.DeliveryYupack = Comma(txtYuPack.Text)
            ev.DeliveryExpress500 = Comma(txt500.Text)
            '20190426 追加2019/04
            ev.DeliveryClickPost = Comma(txtClickPost.Text)
            ev.DeliveryYuPacket = Comma(txtYuPacket.Text)

            ev.DeliveryOther1 = Comma(txtOther1.Text)
            ev.DeliveryOther2 = Comma(txtOther2.Text)
            ev.DeliveryOther3 = Comma(txtOther3.Text)

            ' The default delivery mail comes from the form field intDeliverNo, not from a control
            ' read here.
            ev.DeliveryMailDefault = intDeliverNo

            ' Six radio buttons map to 1 to 6. If none is checked, JudgeNoStock keeps its previous
            ' value.
            If rdbStockJudg1.Checked = True Then
                ev.JudgeNoStock = 1
            ElseIf rdbStockJudg2.Checked = True Then
                ev.JudgeNoStock = 2
            ElseIf rdbStockJudg3.Checked = True Then
                ev.JudgeNoStock = 3
            ElseIf rdbStockJudg4.Checked = True Then
                ev.JudgeNoStock = 4
            ElseIf rdbStockJudg5.Checked = True Then
                ev.JudgeNoStock = 5
            ElseIf rdbStockJudg6.Checked = True Then
                ev.JudgeNoStock = 6
            End If
            If IsNumeric(txtUnderPrice.Text) = True Then
                ev.CPUnderPrice = CInt(txtUnderPrice.Text)
            Else
                ev.CPUnderPrice = 0
            End If
            ev.CPSecandPriceChkFlg = ckbSecandPriceChk.CheckState
            ev.CPIgnoreBeginneFlg = ckbIgnoreBeginne.CheckState
            ' The fallback of 1000 is also written back into the combo, so the form shows the
            ' stored value.
            If IsNumeric(cmbOnlyOnePrice.Text.Trim) = True Then
                ev.CPOnlyOnePrice = CInt(cmbOnlyOnePrice.Text.Trim)
            Else
                ev.CPOnlyOnePrice = 1000
                cmbOnlyOnePrice.Text = ev.CPOnlyOnePrice.ToString
            End If

            ' Each judge field changes only when its text is non-empty and numeric. Otherwise the
            ' earlier value stays. The txtNew value goes to Parameters.NewCompare rather than to
            ' ev.
            If txtUsedNew.Text <> "" Then
                If IsNumeric(txtUsedNew.Text) = True Then
                    ev.StoreJudge01 = CDbl(txtUsedNew.Text)
                End If
            End If
            If txtUsedVeryGood.Text <> "" Then
                If IsNumeric(txtUsedVeryGood.Text) = True Then
                    ev.StoreJudge02 = CDbl(txtUsedVeryGood.Text)
                End If
            End If
            If txtUsedGood.Text <> "" Then
                If IsNumeric(txtUsedGood.Text) = True Then
                    ev.StoreJudge03 = CDbl(txtUsedGood.Text)
                End If
            End If
            If txtUsedFunny.Text <> "" Then
                If IsNumeric(txtUsedFunny.Text) = True Then
                    ev.StoreJudge04 = CDbl(txtUsedFunny.Text)
                End If
            End If
            If txtNew.Text <> "" Then
                If IsNumeric(txtNew.Text) = True Then
                    Parameters.NewCompare = CDbl(txtNew.Text)
                End If
            End If
            If txtCollectNew.Text <> "" Then
                If IsNumeric(txtCollectNew.Text) = True Then
                    ev.StoreJudge06 = CDbl(txtCollectNew.Text)
                End If
            End If
            If txtCollectVeryGood.Text <> "" Then
                If IsNumeric(txtCollectVeryGood.Text) = True Then
                    ev.StoreJudge07 = CDbl(txtCollectVeryGood.Text)
                End If
            End If
            If txtCollectGood.Text <> "" Then
                If IsNumeric(txtCollectGood.Text) = True Then
                    ev.StoreJudge08 = CDbl(txtCollectGood.Text)
                End If
            End If
            If txtCollectFunny.Text <> "" Then
                If IsNumeric(txtCollectFunny.Text) = True Then
                    ev.StoreJudge09 = CDbl(txtCollectFunny.Text)
                End If
            End If
            If txtReSell.Text <> "" Then
                If IsNumeric(txtReSell.Text) = True Then
                    ev.StoreJudge10 = CDbl(txtReSell.Text)
                End If
            End If
            ' Empty text maps to 0, "最安値" to 1 and "２番手" to 2. Any other text leaves CPCondition4
            ' unchanged.
            If cmbCondition2.Text = "" Then
                ev.CPCondition4 = 0
            ElseIf cmbCondition2.Text = "最安値" Then
                ev.CPCondition4 = 1
            ElseIf cmbCondition2.Text = "２番手" Then
                ev.CPCondition4 = 2
            End If

            ' When none of the first three buttons is checked, the value falls through to 3.
            If rdbMatchTyukoSinpin.Checked = True Then
                ev.CPConditionMatch4 = 0
            ElseIf rdbMatchVeryGood.Checked = True Then
                ev.CPConditionMatch4 = 1
            ElseIf rdbMatchGood.Checked = True Then
                ev.CPConditionMatch4 = 2
            Else
                ev.CPConditionMatch4 = 3
            End If

            ' Empty text stores -1. Non-empty text that is not numeric makes CInt throw.
            If cmbExhibitMonth.Text = "" Then
                ev.CPUnconditionalPeriod = -1
            Else
                ev.CPUnconditionalPeriod = CInt(cmbExhibitMonth.Text)
            End If
            If cmbDeadlineMonthCompetitivePricing.Text = "" Then
                Parameters.DeadlineMonthCompetitivePricing = -1
            Else
                Parameters.DeadlineMonthCompetitivePricing = CInt(cmbDeadlineMonthCompetitivePricing.Text)
            End If

            ev.OSMargePrint = rdbOneSheetPrint.Checked


            ev.OSLabelPrintFlg = rdbSeparatePrint.Checked

            ' The yu-mail sheet is stored as 100. Otherwise the 8 or 10 buttons are used, and 12
            ' is stored when neither is checked.
            If rdbYuMailSheet.Checked = True Then
                ev.OSLabelPrintSheet = 100
            ElseIf rdb8Sheet.Checked = True Then
                ev.OSLabelPrintSheet = 8
            ElseIf rdb10Sheet.Checked = True Then
                ev.OSLabelPrintSheet = 10
            Else
                ev.OSLabelPrintSheet = 12
            End If

            ev.OSMultiOrder = ckbSeparatePrint.Checked

            ev.OSGreeting = Comma(txtOrderSheetAgree.Text)
            ev.OSSheetSigneture = Comma(txtOrderSheetSig.Text)
            ev.OCommentFlg = ckbComment.CheckState
            ev.OComment = txtComment.Text


            ev.OSKUFlg = ckbSKU.CheckState
            ev.OSKUPrefix = cmbSKU.Text
            ' The full-width texts must match exactly. Any other text leaves OOverSeaSelect
            ' unchanged.
            Select Case cmbOverSeaDeliv.Text
                Case "１１　国内発送のみ配送可"
                    ev.OOverSeaSelect = 11
                Case "１２　アジア全域に配送可"
                    ev.OOverSeaSelect = 12
                Case "１３　アジア、北米、ヨーロッパ全域に配送可"
                    ev.OOverSeaSelect = 13
                Case "１４　海外全域に配送可"
                    ev.OOverSeaSelect = 14

            End Select
            ' The leading token of the selected item, up to the first space, is the numeric code.
            ' For example, "3 something" stores 3.
            ev.Condition = CInt(CStr(cmbCondition.SelectedItem).Split(" ")(0))
            ' Empty text stores 0. Text that is non-empty but not numeric throws.
            If txtLowPrince.Text = "" Then
                ev.BuyPrice = 0
            Else
                ev.BuyPrice = CInt(txtLowPrince.Text)
            End If
            ev.OMobileMailSend = ckbSendKeitai.CheckState

            ev.OMobileMeilAddress1 = txtKeitaiMailAddress.Text

            ev.OOrderProcAutoFlg = ckbAutoSet.CheckState

            ' The three flow texts map to 1, 2 and 3. Any other text keeps the previous
            ' OOrderProcState.
            Select Case cmbAutoSend.Text
                Case "１．受注 --> ２．納品書印刷 --> ３．受注メール送信"

                    ev.OOrderProcState = 1
                Case "１．受注 --> ２．納品書印刷"

                    ev.OOrderProcState = 2
                Case "１．受注 --> ２．受注メール送信"

                    ev.OOrderProcState = 3
            End Select
            ev.isLimitRate = ckbLimitRate.Checked
            ' Numeric text is converted implicitly to LimitRate. Anything else stores 0.
            If IsNumeric(txtLimitRate.Text) = True Then
                ev.LimitRate = txtLimitRate.Text
            Else
                ev.LimitRate = 0
            End If

            Parameters.isUnderPriceSiire = chkUnderPriceSiire.Checked
            If IsNumeric(txtUnderPriceSiire.Text.Trim) = True Then
                Parameters.UnderPriceSiire = CInt(txtUnderPriceSiire.Text.Trim)
            Else
                Parameters.UnderPriceSiire = 0
            End If

            Parameters.isFBAOnly = chkFbaOnly.Checked
            ' Blank text stores 0. Otherwise the trimmed text is converted implicitly, and text
            ' that is not numeric throws.
            If txtNotFBAOnly.Text.Trim = "" Then
                Parameters.NotFBAOnly = 0
            Else
                Parameters.NotFBAOnly = txtNotFBAOnly.Text.Trim
            End If
            Parameters.isNotFBAOnly = chkNotFbaOnly.Checked
            Parameters.isNotCVS = chkCvs.Checked
            Parameters.isNotCOD = chkCod.Checked
            Parameters.isRemoveUsed = chkRemoveUsed.Checked

            Dim index1 As Integer
            Dim index2 As Integer

            ' Columns are found by their header text. If a header is not present, its index stays
            ' 0, the first column.
            For Each dgc As DataGridViewColumn In DtGrid_ShipGroup.Columns
                If dgc.HeaderCell.Value = "マケプレ配送" Then
                    index1 = dgc.Index
                ElseIf dgc.HeaderCell.Value = "配送パターン" Then
                    index2 = dgc.Index
                End If
            Next

            Dim listShipGroup = New List(Of String)
            ' Each row with its ship checkbox set adds its pattern name. For example, checked rows
            ' "A" and "C" give "A" & vbTab & "C".
            For Each dgr As DataGridViewRow In DtGrid_ShipGroup.Rows
                If dgr.Cells(index1).Value = True Then
                    listShipGroup.Add(CType(dgr.Cells(index2).Value, String))
                End If
            Next
            Parameters.MarketPlacePrimeShipGroup = String.Join(vbTab, listShipGroup.ToArray)

            ' ev.Save() runs before the UI feedback, so a programmatic call with Nothing still
            ' persists the settings.
            ev.Save()
            If Not IsNothing(sender) Then
                ChangeTabname()
                MessageBox.Show("保存が終了しました。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
                frmMain.RecieveMessage("情報設定を保存しました")
                MainFrm.OperationLog("各種設定保存時 SpApiOAuthFlag: " & Parameters.SpApiOAuthFlag)
                ' DoEvents lets the form repaint after the message box and the notices.
                Application.DoEvents()
            End If
            ev = Nothing
            ' The schedule check below reads the flags back through
            ' DataBase.dbEnvironment.Environment after Update(), not through ev.
            DataBase.dbEnvironment.Update()

            ' If any of the four mail-check flags is on, the schedule and the timer are rebuilt.
            If DataBase.dbEnvironment.Environment.MailCheckFlg01 = True Or DataBase.dbEnvironment.Environment.MailCheckFlg02 = True Or DataBase.dbEnvironment.Environment.MailCheckFlg03 = True Or DataBase.dbEnvironment.Environment.MailCheckFlg04 = True Then
                If DataBase.dbEnvironment.Environment.MailCheckFlg01 = True Then

                    ' The next run is now plus MailCheckInterval minutes, so an interval of 30 at
                    ' 10:00 gives 10:30. It is written to the exemanage row with ExecID 1 using
                    ' the Date's default string form.
                    Dim iNextExecTime As Date = DateAdd(DateInterval.Minute, DataBase.dbEnvironment.Environment.MailCheckInterval, Now())

                    UtilSymeren.WriteDB("Update exemanage Set ExecTime = '" & iNextExecTime & "' Where ExecID = 1")

                End If
                ' The old timer is disabled and disposed before it is replaced, so two timers do
                ' not run at once.
                If Not MainFrm.Timer Is Nothing Then
                    MainFrm.Timer.Enabled = False
                    MainFrm.Timer.Dispose()
                End If
                ' The new timer ticks every 60000 ms, one minute. AutoReset makes it repeat.
                MainFrm.Timer = New System.Timers.Timer(60000)

                MainFrm.Timer.AutoReset = True
                MainFrm.Timer.Enabled = True
            Else
                ' When all flags are off, the timer is only disabled and is kept for a later save.
                If Not MainFrm Is Nothing Then
                    If Not MainFrm.Timer Is Nothing Then
                        MainFrm.Timer.Enabled = False
                    End If
                End If

            End If

        Catch ex As Exception
            ' Any failure shows the full exception text and is logged. The success message is not
            ' shown.
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub


#End Region


End Class
End Namespace
