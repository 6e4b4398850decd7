' Gathers the FBA settings on this form into name/value pairs and passes each one to UpDateA, one
' after another, in a single pass under a wait cursor. Text fields are checked with IsNumeric and
' fall back to 0, -1 or fixed numbers when invalid. Some blank fields make no call at all. Check
' boxes become "True"/"False" strings or CheckState numbers. Combo boxes and radio groups are
' mapped to integer codes. An exception stops the pass where it happens: calls already made are
' not undone here, and the error is shown and logged.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Symeren.CoreComponent.Util
Imports Symeren.CoreComponent.Db.Dao

Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    Private Sub SaveYobiA()

        Try

            Me.Cursor = Cursors.WaitCursor

            ' When the box is checked but the text is not numeric, neither branch runs, so strD
            ' gets no call at all; it is set to "0" only when the box is unchecked.
            If chkOffP.Checked = True And IsNumeric(cmbP.Text) = True Then
                UpDateA("strD", cmbP.Text)
            ElseIf chkOffP.Checked = False Then
                UpDateA("strD", "0")
            End If
            If chkOffEn.Checked = True And IsNumeric(cmbEn.Text) = True Then
                UpDateA("intC", cmbEn.Text)
            ElseIf chkOffEn.Checked = False Then
                UpDateA("intC", 0)
            End If
            ' CStr of a Boolean gives "True" or "False", so these flags are passed as text. The
            ' next lines pass the raw Boolean and the SelectedItem object instead.
            UpDateA("bolD", CStr(chkOffP.Checked))
            UpDateA("bolE", CStr(chkOffEn.Checked))

            UpDateA("isUpConditionOnly", chkUpConditionOnly.Checked)
            UpDateA("UpConditionOnlyPercent", cmbUpConditionOnlyPercent.SelectedItem)
            '下位だった場合仕入れしない
            UpDateA("isDownConditionOnly", chkDownConditionOnly.Checked)

            ' Yen and percent are exclusive: the chosen mode keeps its value and the other is
            ' zeroed. For example, checked with "50" gives isKaYen=True, KaYen="50", KaPercent=0.
            If chkKaYen.Checked Then
                UpDateA("isKaYen", True)
                UpDateA("isKaPercent", False)
                UpDateA("KaYen", cmbKaYen.Text.Trim())
                UpDateA("KaPercent", 0)
            Else
                UpDateA("isKaYen", False)
                UpDateA("isKaPercent", True)
                UpDateA("KaYen", 0)
                UpDateA("KaPercent", ComboBox2.Text.Trim())
            End If

            ' CInt runs only after IsNumeric, but numeric text too large for Integer (such as
            ' "1e20") still throws. The Catch then skips every setting after this point.
            If IsNumeric(txtFBALowPrice.Text.Trim) Then
                UpDateA("FBALowPrice", CInt(txtFBALowPrice.Text.Trim))
            Else
                UpDateA("FBALowPrice", 0)
            End If
            If IsNumeric(txtLowMarketPrice.Text.Trim) Then
                UpDateA("MarketPlacePrimeLowPrice", CInt(txtLowMarketPrice.Text.Trim))
            Else
                UpDateA("MarketPlacePrimeLowPrice", 0)
            End If
            ' Both indexes stay 0 if no header matches, so an unmatched grid reads both values
            ' from the first column.
            Dim NoCol As Integer
            Dim NoCol2 As Integer
            Dim shipPatterns As List(Of String)
            For Each clmn As DataGridViewColumn In DtGrid_ShipGroup.Columns
                If clmn.HeaderCell.Value = "マケプレ配送" Then
                    NoCol = clmn.Index
                ElseIf clmn.HeaderCell.Value = "配送パターン" Then
                    NoCol2 = clmn.Index
                End If
            Next

            shipPatterns = New List(Of String)
            ' Collects the pattern name from each row whose shipping check cell equals True.
            For Each dgr As DataGridViewRow In DtGrid_ShipGroup.Rows
                If dgr.Cells(NoCol).Value = True Then
                    shipPatterns.Add(dgr.Cells(NoCol2).Value)
                End If

            Next
            ' Names are tab-joined, e.g. "A" and "B" become "A<Tab>B". No checked rows gives an
            ' empty string.
            UpDateA("MarketPlacePrimeShipGroup", String.Join(ControlChars.Tab, shipPatterns.ToArray))


            UpDateA("isCartNotPriceChange", CStr(chkCartNotPriceChange.Checked))
            UpDateA("isUsedCartYen", CStr(chkUsedCartYen.Checked))
            UpDateA("isUsedCartPercent", CStr(chkUsedCartPercent.Checked))
            UpDateA("UsedCartYen", cmbUsedCartYen.Text.Trim)
            UpDateA("UsedCartPercent", cmbUsedCartPercent.Text.Trim)
            UpDateA("isNewCartYen", CStr(chkCartNewYen.Checked))
            UpDateA("isNewCartPercent", CStr(chkCartNewPercent.Checked))
            UpDateA("NewCartYen", cmbCartNewYen.Text.Trim)
            UpDateA("NewCartPercent", cmbCartNewPercent.Text.Trim)


            UpDateA("isAmazonCartYen", CStr(chkAmazonCartYen.Checked))
            UpDateA("isAmazonCartPercent", CStr(chkAmazonCartPercent.Checked))
            UpDateA("AmazonCartYen", cmbAmazonCartYen.Text.Trim)
            UpDateA("AmazonCartPercent", cmbAmazonCartPercent.Text.Trim)
            ' Each non-numeric shipping field is replaced by its own fixed default, not by 0.
            If IsNumeric(txtSouryouBook.Text.Trim()) = True Then
                UpDateA("SouryouBook", txtSouryouBook.Text.Trim)
            Else
                UpDateA("SouryouBook", 257)
            End If
            If IsNumeric(txtSouryouMusic.Text.Trim()) = True Then
                UpDateA("SouryouMusic", txtSouryouMusic.Text.Trim)
            Else
                UpDateA("SouryouMusic", 350)
            End If
            If IsNumeric(txtSouryouDVD.Text.Trim()) = True Then
                UpDateA("SouryouDVD", txtSouryouDVD.Text.Trim)
            Else
                UpDateA("SouryouDVD", 350)
            End If
            If IsNumeric(txtSouryouVideo.Text.Trim()) = True Then
                UpDateA("SouryouVideo", txtSouryouVideo.Text.Trim)
            Else
                UpDateA("SouryouVideo", 391)
            End If
            If IsNumeric(txtSouryouOther.Text.Trim()) = True Then
                UpDateA("SouryouOther", txtSouryouOther.Text.Trim)
            Else
                UpDateA("SouryouOther", 340)
            End If

            UpDateA("isSinpinNotPriceChange", CStr(chkSinpinNotPriceChange.Checked))

            UpDateA("isHoboSinpinNotPriceChange", CStr(chkHoboSinpinNotPriceChange.Checked))

            ' CStr of a CheckState enum yields its number ("0", "1" or "2"), so these three-state
            ' boxes are stored differently from the Checked-based "True"/"False" flags.
            UpDateA("isBigShop", CStr(ckbIgnoreBigShop.CheckState))
            UpDateA("HightEvaluationLimit", cmbHightEvaluationLimit.Text.Trim)
            UpDateA("isLowRating", CStr(ckbIgnoreLowRating.CheckState))
            UpDateA("LowRatingLimit", cmbLowRatingLimit.Text.Trim)
            UpDateA("isHighUnderLimitNoIgnore", CStr(ckbHighUnderLimitNoIgnore.CheckState))
            UpDateA("isUnderPriceSiire", CStr(chkUnderPriceSiire.Checked)) '10/29追加
            If IsNumeric(txtUnderPriceSiire.Text.Trim) Then
                UpDateA("UnderPriceSiire", CInt(txtUnderPriceSiire.Text.Trim))
            Else
                UpDateA("UnderPriceSiire", 0)
            End If
            UpDateA("isFBAOnly", CStr(chkFbaOnly.Checked))
            '除外「未指定」「除外しない」時、それぞれ「0」を登録する
            If txtNotFBAOnly.Text.Trim() = "" Then
                UpDateA("NotFBAOnly", 0)
            Else
                UpDateA("NotFBAOnly", txtNotFBAOnly.Text.Trim)
            End If
            UpDateA("isNotFBAOnly", CStr(chkNotFbaOnly.Checked))
            UpDateA("isNotCVS", CStr(chkCvs.Checked))
            UpDateA("isNotCOD", CStr(chkCod.Checked)) '10/29追加
            UpDateA("isRemoveUsed", CStr(chkRemoveUsed.Checked)) '10/29追加
            '除外
            If cmbAmazonIgnore.SelectedItem = "除外しない" Then
                UpDateA("AmazonIgnore", 0)
            ElseIf cmbAmazonIgnore.SelectedItem = "除外する" Then
                UpDateA("AmazonIgnore", 1)
            ElseIf cmbAmazonIgnore.SelectedItem = "ランク上位なら除外" Then
                UpDateA("AmazonIgnore", 2)
            End If
            '在庫判定
            If rdbStockJudg1.Checked Then
                UpDateA("JudgeNoStock", 1)
            ElseIf rdbStockJudg2.Checked Then
                UpDateA("JudgeNoStock", 2)
            ElseIf rdbStockJudg3.Checked Then
                UpDateA("JudgeNoStock", 3)
            ElseIf rdbStockJudg4.Checked Then
                UpDateA("JudgeNoStock", 4)
            ElseIf rdbStockJudg5.Checked Then '7/26追加
                UpDateA("JudgeNoStock", 5)
            ElseIf rdbStockJudg6.Checked Then '2020/8/29追加
                UpDateA("JudgeNoStock", 6)
            End If
            If IsNumeric(txtUnderPrice.Text) Then
                UpDateA("CPUnderPrice", CInt(txtUnderPrice.Text))
            Else
                UpDateA("CPUnderPrice", 0)
            End If
            UpDateA("CPSecandPriceChkFlg", CStr(ckbSecandPriceChk.CheckState))
            UpDateA("CPIgnoreBeginneFlg", CStr(ckbIgnoreBeginne.CheckState))

            ' The fallback 1000 is also written back into the combo, so the form shows the value
            ' that was passed.
            If IsNumeric(cmbOnlyOnePrice.Text.Trim) Then
                UpDateA("CPOnlyOnePrice", CInt(cmbOnlyOnePrice.Text.Trim))
            Else
                UpDateA("CPOnlyOnePrice", 1000)
                cmbOnlyOnePrice.Text = "1000"
            End If
            ' Each of these thresholds gets a call only when its text is non-empty and numeric.
            ' Otherwise no call is made, rather than passing 0.
            If txtUsedNew.Text <> "" Then
                If IsNumeric(txtUsedNew.Text) Then
                    UpDateA("StoreJudge01", txtUsedNew.Text)
                End If
            End If
            If txtUsedVeryGood.Text <> "" Then
                If IsNumeric(txtUsedVeryGood.Text) Then
                    UpDateA("StoreJudge02", txtUsedVeryGood.Text)
                End If
            End If
            If txtUsedGood.Text <> "" Then
                If IsNumeric(txtUsedGood.Text) Then
                    UpDateA("StoreJudge03", txtUsedGood.Text)
                End If
            End If
            If txtUsedFunny.Text <> "" Then
                If IsNumeric(txtUsedFunny.Text) Then
                    UpDateA("StoreJudge04", txtUsedFunny.Text)
                End If
            End If
            If txtNew.Text <> "" Then
                If IsNumeric(txtNew.Text) Then
                    UpDateA("NewCompare", txtNew.Text)
                End If
            End If
            If txtCollectNew.Text <> "" Then
                If IsNumeric(txtCollectNew.Text) Then
                    UpDateA("StoreJudge06", txtCollectNew.Text)
                End If
            End If
            If txtCollectVeryGood.Text <> "" Then
                If IsNumeric(txtCollectVeryGood.Text) Then
                    UpDateA("StoreJudge07", txtCollectVeryGood.Text)
                End If
            End If
            If txtCollectGood.Text <> "" Then
                If IsNumeric(txtCollectGood.Text) Then
                    UpDateA("StoreJudge08", txtCollectGood.Text)
                End If
            End If
            If txtCollectFunny.Text <> "" Then
                If IsNumeric(txtCollectFunny.Text) Then
                    UpDateA("StoreJudge09", txtCollectFunny.Text)
                End If
            End If
            If txtReSell.Text <> "" Then
                If IsNumeric(txtReSell.Text) Then
                    UpDateA("StoreJudge10", txtReSell.Text)
                End If
            End If
            ' Blank maps to 0, the two listed texts to 1 and 2. Any other text makes no call.
            If cmbCondition2.Text = "" Then
                UpDateA("CPCondition4", 0)
            ElseIf cmbCondition2.Text = "最安値" Then
                UpDateA("CPCondition4", 1)
            ElseIf cmbCondition2.Text = "２番手" Then
                UpDateA("CPCondition4", 2)
            End If
            ' The Else branch also catches the case where none of the first three radios is
            ' checked, yielding 3.
            If rdbMatchTyukoSinpin.Checked Then
                UpDateA("CPConditionMatch4", 0)
            ElseIf rdbMatchVeryGood.Checked Then
                UpDateA("CPConditionMatch4", 1)
            ElseIf rdbMatchGood.Checked Then
                UpDateA("CPConditionMatch4", 2)
            Else
                UpDateA("CPConditionMatch4", 3)
            End If

            '10/15追加開始
            '出品月数
            If cmbExhibitMonth.Text = "" Then
                UpDateA("CPUnconditionalPeriod", -1)
            Else
                UpDateA("CPUnconditionalPeriod", CInt(cmbExhibitMonth.Text))
            End If
            If cmbDeadlineMonthCompetitivePricing.Text = "" Then
                UpDateA("TmpDeadlineMonthCompetitivePricing", -1)
            Else
                UpDateA("TmpDeadlineMonthCompetitivePricing", CInt(cmbDeadlineMonthCompetitivePricing.Text))
            End If
            ' Passed as a Boolean, not through CStr like most flags above.
            UpDateA("isLimitRate", ckbLimitRate.Checked)
            If (IsNumeric(txtLimitRate.Text)) Then
                UpDateA("LimitRate", CInt(txtLimitRate.Text))
            Else
                UpDateA("LimitRate", 0)
            End If
            '10/15追加終了

            ' ブースカ上位度
            UpDateA("BoosterLevel", CInt(cmbBoosterLevel.Text))

            ' The message box is modal, so the main form's status message is sent only after the
            ' user closes it.
            MessageBox.Show("予備エリアに保存しました。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)
            frmMain.RecieveMessage("予備エリアに保存しました")

            ' Lets pending window messages be processed before Finally resets the cursor.
            Application.DoEvents()

        Catch ex As Exception
            ' The full exception text, including the stack trace, is shown and also passed to the
            ' error log.
            MsgBox(ex.ToString)
            Call UtilSymeren.ErrorLog(ex.ToString, False)
        Finally
            ' Runs on success and on failure, so the wait cursor set at the start never stays on.
            Me.Cursor = Cursors.Default
        End Try


    End Sub

End Class
End Namespace
