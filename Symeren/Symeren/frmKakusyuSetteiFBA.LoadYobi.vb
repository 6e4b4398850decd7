' Restores the FBA settings screen from the saved reserve copy in the Parameters table, where each
' row pairs a Key name with a value in column A. LoadYobiA reads the whole table once and walks
' its rows in table order. Each Key is tested against a fixed list of names, and column A is
' written into the matching text box, combo box, check box, radio button or ship-group grid cell.
' Keys that are not on the list are skipped. Controls whose key is absent keep what they already
' showed. Values are copied as text, run through CInt or CBool, or replaced by a fixed default
' when a few numeric keys are empty.
Option Strict Off
Option Explicit On

Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports Symeren.CoreComponent
Imports System.Net.Http
Imports System.Security.Cryptography
Imports Newtonsoft.Json

Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the form controls from the Parameters rows and then shows a completion message.
    ''' Conversions are late-bound because Option Strict is Off. If a value cannot be converted, an
    ''' exception is thrown and the loop stops at that row. Controls set from earlier rows keep
    ''' their new values, and later rows are never applied.
    ''' </summary>
    Private Sub LoadYobiA()

        Dim Dset As DataSet
        Dim Dtable As DataTable
        Dim Drow As DataRow

        ' Holds the numeric exclusion code for the AmazonIgnore key so it can be turned into one
        ' of three combo box captions.
        Dim AmazonIgnore As Integer

        ' Holds the tab-separated pattern names of MarketPlacePrimeShipGroup. The two indexes
        ' below hold the grid columns found by header text. Both are set only when that key's row
        ' is reached.
        Dim tmps() As String
        Dim MarketPlacePrimeShipGroupIdx As Integer
        Dim MarketPlacePrimeShipPatternIdx As Integer

        Try

            ' Shows the wait cursor while the table is read and the controls are filled. The
            ' Finally block restores the default cursor on both success and failure.
            Cursor = Cursors.WaitCursor

            ' Reads every row of Parameters into a DataSet whose table is named "[Parameters]".
            ' That name must match the one used in the Tables lookup below.
            Dset = UtilSymeren.ReadDB("Select * From [Parameters] ", "[Parameters]")
            ' When the read returns Nothing, no control is touched, but the completion message
            ' below is still shown.
            If Dset Is Nothing = False Then
                Dtable = Dset.Tables("[Parameters]")

                ' Each key test is a separate If with no early exit, so one row can feed more than
                ' one block. CPCondition4 is tested twice.
                For Each Drow In Dtable.Rows

                    If Drow("Key") = "CPUnderPrice" Then
                        ' Copied unchanged with no numeric check or default, so the text box shows
                        ' whatever text the row holds.
                        txtUnderPrice.Text = Drow("A")
                    End If

                    If Drow("Key") = "FBALowPrice" Then
                        ' An empty value shows 0. Otherwise CInt rounds the stored text, so
                        ' "1200.6" shows 1201, and text that is not a number throws and stops the
                        ' load.
                        If Drow("A") = "" Then
                            txtFBALowPrice.Text = 0
                        Else
                            txtFBALowPrice.Text = CInt(Drow("A"))
                        End If
                    End If

                    If Drow("Key") = "MarketPlacePrimeLowPrice" Then
                        If Drow("A") = "" Then
                            txtLowMarketPrice.Text = 0
                        Else
                            txtLowMarketPrice.Text = CInt(Drow("A"))
                        End If
                    End If

                    If Drow("Key") = "SouryouBook" Then
                        ' Null and empty values both fall back to 257. The other Souryou keys
                        ' below follow the same pattern with 350, 350, 391 and 340.
                        If IsDBNull(Drow("A")) Then
                            txtSouryouBook.Text = 257
                        Else
                            If Drow("A") = "" Then
                                txtSouryouBook.Text = 257
                            Else
                                txtSouryouBook.Text = CInt(Drow("A"))
                            End If
                        End If
                    End If

                    If Drow("Key") = "SouryouMusic" Then
                        If IsDBNull(Drow("A")) Then
                            txtSouryouMusic.Text = 350
                        Else
                            If Drow("A") = "" Then
                                txtSouryouMusic.Text = 350
                            Else
                                txtSouryouMusic.Text = CInt(Drow("A"))
                            End If
                        End If
                    End If

                    If Drow("Key") = "SouryouDVD" Then
                        If IsDBNull(Drow("A")) Then
                            txtSouryouDVD.Text = 350
                        Else
                            If Drow("A") = "" Then
                                txtSouryouDVD.Text = 350
                            Else
                                txtSouryouDVD.Text = CInt(Drow("A"))
                            End If
                        End If
                    End If

                    If Drow("Key") = "SouryouVideo" Then
                        If IsDBNull(Drow("A")) Then
                            txtSouryouVideo.Text = 391
                        Else
                            If Drow("A") = "" Then
                                txtSouryouVideo.Text = 391
                            Else
                                txtSouryouVideo.Text = CInt(Drow("A"))
                            End If
                        End If
                    End If

                    If Drow("Key") = "SouryouOther" Then
                        If IsDBNull(Drow("A")) Then
                            txtSouryouOther.Text = 340
                        Else
                            If Drow("A") = "" Then
                                txtSouryouOther.Text = 340
                            Else
                                txtSouryouOther.Text = CInt(Drow("A"))
                            End If
                        End If
                    End If

                    If Drow("Key") = "CPSecandPriceChkFlg" Then
                        ' CInt turns the stored number into a CheckState: 0 is Unchecked, 1 is
                        ' Checked and 2 is Indeterminate. An empty or null value throws here,
                        ' because this key has no default branch.
                        ckbSecandPriceChk.CheckState = CInt(Drow("A"))
                    End If

                    If Drow("Key") = "isHighUnderLimitNoIgnore" Then
                        ckbHighUnderLimitNoIgnore.CheckState = CInt(Drow("A"))
                    End If

                    If Drow("Key") = "CPIgnoreBeginneFlg" Then
                        ckbIgnoreBeginne.CheckState = CInt(Drow("A"))
                    End If

                    If Drow("Key") = "isBigShop" Then
                        ckbIgnoreBigShop.CheckState = CInt(Drow("A"))
                    End If

                    If Drow("Key") = "HightEvaluationLimit" Then
                        If IsDBNull(Drow("A")) Then
                            cmbHightEvaluationLimit.Text = 300000
                        Else
                            If Drow("A") = "" Then
                                cmbHightEvaluationLimit.Text = 300000
                            Else
                                ' Unlike the keys above, the stored value is used as text without
                                ' CInt. Only a null or empty value is replaced by 300000.
                                cmbHightEvaluationLimit.Text = Drow("A")
                            End If
                        End If
                    End If

                    If Drow("Key") = "isLowRating" Then
                        ckbIgnoreLowRating.CheckState = CInt(Drow("A"))
                    End If

                    If Drow("Key") = "LowRatingLimit" Then
                        If Drow("A") = "" Then
                            ' Empty falls back to 70. A null value is not tested first, unlike the
                            ' Souryou keys.
                            cmbLowRatingLimit.Text = 70
                        Else
                            cmbLowRatingLimit.Text = CInt(Drow("A"))
                        End If
                    End If

                    If Drow("Key") = "isLimitRate" Then
                        ' CBool accepts "True"/"False" text or a number. For example, "0" gives
                        ' False and "1" gives True, while other text throws.
                        ckbLimitRate.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "LimitRate" Then
                        If Drow("A") = "" Then
                            txtLimitRate.Text = 0
                        Else
                            txtLimitRate.Text = CInt(Drow("A"))
                        End If
                    End If

                    If Drow("Key") = "isUnderPriceSiire" Then
                        chkUnderPriceSiire.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "UnderPriceSiire" Then
                        If Drow("A") = "" Then
                            txtUnderPriceSiire.Text = 0
                        Else
                            txtUnderPriceSiire.Text = CInt(Drow("A"))
                        End If
                    End If

                    If Drow("Key") = "isFBAOnly" Then
                        chkFbaOnly.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "isNotFBAOnly" Then
                        chkNotFbaOnly.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "NotFBAOnly" Then
                        If Drow("A") = "" Then
                            txtNotFBAOnly.Text = 0
                        Else
                            txtNotFBAOnly.Text = CInt(Drow("A"))
                        End If
                    End If

                    If Drow("Key") = "isSinpinNotPriceChange" Then
                        chkSinpinNotPriceChange.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "isHoboSinpinNotPriceChange" Then
                        chkHoboSinpinNotPriceChange.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "isRemoveUsed" Then
                        chkRemoveUsed.Checked = CBool(Drow("A"))
                    End If

                    If Drow("Key") = "AmazonIgnore" Then
                        ' Only 0, 1 and 2 pick a caption. Any other number leaves the combo box
                        ' selection as it was.
                        AmazonIgnore = CInt(Drow("A"))
                        If AmazonIgnore = 0 Then
                            cmbAmazonIgnore.SelectedItem = "除外しない"
                        ElseIf AmazonIgnore = 1 Then
                            cmbAmazonIgnore.SelectedItem = "除外する"
                        ElseIf AmazonIgnore = 2 Then
                            cmbAmazonIgnore.SelectedItem = "ランク上位なら除外"
                        End If
                    End If

                    If Drow("Key") = "JudgeNoStock" Then
                        ' Compared as text, so "1" to "6" each check one radio button, and any
                        ' other value leaves the group unchanged.
                        If Drow("A") = "1" Then
                            rdbStockJudg1.Checked = True
                        ElseIf Drow("A") = "2" Then
                            rdbStockJudg2.Checked = True
                        ElseIf Drow("A") = "3" Then
                            rdbStockJudg3.Checked = True
                        ElseIf Drow("A") = "4" Then
                            rdbStockJudg4.Checked = True
                        ElseIf Drow("A") = "5" Then
                            rdbStockJudg5.Checked = True
                        ElseIf Drow("A") = "6" Then
                            rdbStockJudg6.Checked = True
                        End If
                    End If

                    If Drow("Key") = "CPOnlyOnePrice" Then
                        ' Falls back to 1000 whenever the value is not numeric, including null or
                        ' empty text.
                        If IsNumeric(Drow("A")) Then
                            cmbOnlyOnePrice.Text = CInt(Drow("A"))
                        Else
                            cmbOnlyOnePrice.Text = 1000
                        End If
                    End If

                    If Drow("Key") = "StoreJudge01" Then
                        ' The StoreJudge and NewCompare values are applied only when they are
                        ' numeric. Otherwise the text box keeps its current content, because no
                        ' default is written.
                        If IsNumeric(Drow("A")) Then
                            txtUsedNew.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge02" Then
                        If IsNumeric(Drow("A")) Then
                            txtUsedVeryGood.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge03" Then
                        If IsNumeric(Drow("A")) Then
                            txtUsedGood.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge04" Then
                        If IsNumeric(Drow("A")) Then
                            txtUsedFunny.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "NewCompare" Then
                        If IsNumeric(Drow("A")) Then
                            txtNew.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge06" Then
                        If IsNumeric(Drow("A")) Then
                            txtCollectNew.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge07" Then
                        If IsNumeric(Drow("A")) Then
                            txtCollectVeryGood.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge08" Then
                        If IsNumeric(Drow("A")) Then
                            txtCollectGood.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge09" Then
                        If IsNumeric(Drow("A")) Then
                            txtCollectFunny.Text = Drow("A")
                        End If
                    End If

                    If Drow("Key") = "StoreJudge10" Then
                        If IsNumeric(Drow("A")) Then
                            txtReSell.Text = Drow("A")
                        End If
                    End If


                    ' "1" shows the lowest-price choice and "2" shows the second-place choice.
                    ' Other values leave cmbCondition2 unchanged. The same key also drives the
                    ' matching-quality radio buttons further down.
                    If Drow("Key") = "CPCondition4" Then
                        If Drow("A") = "1" Then
                            cmbCondition2.Text = "最安値"
                        ElseIf Drow("A") = "2" Then
                            cmbCondition2.Text = "２番手"
                        End If
                    End If


                    If Drow("Key") = "bolE" Then
                        ' Only the exact text "True" checks the box. Every other value unchecks
                        ' it.
                        If Drow("A") = "True" Then
                            chkOffEn.Checked = True
                        Else
                            chkOffEn.Checked = False
                        End If
                    End If

                    If Drow("Key") = "bolD" Then
                        If Drow("A") = "True" Then
                            chkOffP.Checked = True
                        Else
                            chkOffP.Checked = False
                        End If
                    End If


                    If Drow("Key") = "strD" Then
                        ' Copied straight into the combo box text, so the value need not be one of
                        ' the listed items.
                        cmbP.Text = Drow("A")
                    End If

                    If Drow("Key") = "intC" Then
                        cmbEn.Text = Drow("A")
                    End If

                    '' マッチング品質
                    If Drow("Key") = "CPCondition4" Then
                        ' Reads the same CPCondition4 row as above. For example, "1" both shows
                        ' the lowest-price choice in cmbCondition2 and checks rdbMatchVeryGood.
                        ' "0" and "3" affect only the radio buttons.
                        If Drow("A") = "0" Then
                            rdbMatchTyukoSinpin.Checked = True
                        ElseIf Drow("A") = "1" Then
                            rdbMatchVeryGood.Checked = True
                        ElseIf Drow("A") = "2" Then
                            rdbMatchGood.Checked = True
                        ElseIf Drow("A") = "3" Then
                            rdbMatchCondition.Checked = True
                        End If
                    End If
                    '' 上限固定

                    If Drow("Key") = "isUpConditionOnly" Then
                        ' Only the exact text "True" checks the box. Anything else, including
                        ' "true" or "1", unchecks it, because the comparison is plain text.
                        If Drow("A") = "True" Then
                            chkUpConditionOnly.Checked = True
                        Else
                            chkUpConditionOnly.Checked = False
                        End If
                    End If

                    If Drow("Key") = "UpConditionOnlyPercent" Then
                        ' Assigns the raw column value as the selected item. Selection depends on
                        ' that object being equal to one of the combo box items.
                        cmbUpConditionOnlyPercent.SelectedItem = Drow("A")
                    End If

                    If Drow("Key") = "isDownConditionOnly" Then

                        ' This key is the only "True"/"False" flag here with an explicit null
                        ' check, and it treats null as unchecked.
                        If IsDBNull(Drow("A")) Then
                            chkDownConditionOnly.Checked = False
                        Else
                            If Drow("A") = "True" Then
                                chkDownConditionOnly.Checked = True
                            Else
                                chkDownConditionOnly.Checked = False
                            End If
                        End If
                    End If

                    If Drow("Key") = "isKaYen" Then
                        ' Setting ComboBox2 to "0" clashes with the KaPercent row, which also
                        ' writes ComboBox2. Whichever of the two rows comes later in table order
                        ' decides what ComboBox2 finally shows.
                        If Drow("A") = "True" Then

                            chkKaYen.Checked = True
                            ComboBox2.Text = "0"
                        Else
                            chkKaYen.Checked = False
                        End If
                    End If

                    If Drow("Key") = "isKaPercent" Then
                        If Drow("A") = "True" Then
                            ' cmbKaYen is likewise written both here and by the KaYen row, so with
                            ' isKaPercent "True" the yen amount is kept only if the KaYen row
                            ' comes later.
                            chkKaPercent.Checked = True
                            cmbKaYen.Text = "0"
                        Else
                            chkKaPercent.Checked = False
                        End If
                    End If

                    If Drow("Key") = "KaYen" Then
                        ' CStr gives the stored text unchanged and throws on a null value.
                        cmbKaYen.Text = CStr(Drow("A"))
                    End If

                    If Drow("Key") = "KaPercent" Then
                        ComboBox2.Text = CStr(Drow("A"))
                    End If

                    If Drow("Key") = "CPUnconditionalPeriod" Then
                        ' Shows the stored value as text in the exhibit-month combo box.
                        cmbExhibitMonth.Text = CStr(Drow("A"))
                    End If

                    If Drow("Key") = "TmpDeadlineMonthCompetitivePricing" Then
                        ' Copies the stored deadline-month value into its combo box as text.
                        cmbDeadlineMonthCompetitivePricing.Text = CStr(Drow("A"))
                    End If

                    If Drow("Key") = "isCartNotPriceChange" Then
                        ' Each cart flag below is checked only by the exact text "True". Its
                        ' amount key is copied into the paired combo box as text.
                        If Drow("A") = "True" Then
                            chkCartNotPriceChange.Checked = True
                        Else
                            chkCartNotPriceChange.Checked = False
                        End If
                    End If

                    If Drow("Key") = "isUsedCartYen" Then
                        If Drow("A") = "True" Then
                            chkUsedCartYen.Checked = True
                        Else
                            chkUsedCartYen.Checked = False
                        End If
                    End If

                    If Drow("Key") = "UsedCartYen" Then
                        cmbUsedCartYen.Text = Drow("A")
                    End If

                    If Drow("Key") = "isUsedCartPercent" Then
                        If Drow("A") = "True" Then
                            chkUsedCartPercent.Checked = True
                        Else
                            chkUsedCartPercent.Checked = False
                        End If
                    End If

                    If Drow("Key") = "UsedCartPercent" Then
                        cmbUsedCartPercent.Text = Drow("A")
                    End If

                    If Drow("Key") = "isNewCartYen" Then
                        If Drow("A") = "True" Then
                            chkCartNewYen.Checked = True
                        Else
                            chkCartNewYen.Checked = False
                        End If
                    End If

                    If Drow("Key") = "NewCartYen" Then
                        cmbCartNewYen.Text = Drow("A")
                    End If

                    If Drow("Key") = "isNewCartPercent" Then
                        If Drow("A") = "True" Then
                            chkCartNewPercent.Checked = True
                        Else
                            chkCartNewPercent.Checked = False
                        End If
                    End If

                    If Drow("Key") = "NewCartPercent" Then
                        cmbCartNewPercent.Text = Drow("A")
                    End If

                    If Drow("Key") = "isAmazonCartYen" Then
                        If Drow("A") = "True" Then
                            chkAmazonCartYen.Checked = True
                        Else
                            chkAmazonCartYen.Checked = False
                        End If
                    End If

                    If Drow("Key") = "AmazonCartYen" Then
                        cmbAmazonCartYen.Text = Drow("A")
                    End If

                    If Drow("Key") = "isAmazonCartPercent" Then
                        If Drow("A") = "True" Then
                            chkAmazonCartPercent.Checked = True
                        Else
                            chkAmazonCartPercent.Checked = False
                        End If
                    End If

                    If Drow("Key") = "AmazonCartPercent" Then
                        cmbAmazonCartPercent.Text = Drow("A")
                    End If

                    If Drow("Key") = "BoosterLevel" Then
                        ' Copied as text, so any stored value appears even when it is not one of
                        ' the combo box items.
                        cmbBoosterLevel.Text = Drow("A")
                    End If


                    If Drow("Key") = "MarketPlacePrimeShipGroup" Then

                        ' Finds the two grid columns by header caption rather than by fixed
                        ' position. If a caption is not found, that index keeps its previous
                        ' value, which is 0 on the first pass.
                        For Each DtColm As DataGridViewColumn In DtGrid_ShipGroup.Columns

                            If DtColm.HeaderCell.Value = "マケプレ配送" Then
                                MarketPlacePrimeShipGroupIdx = DtColm.Index

                            ElseIf DtColm.HeaderCell.Value = "配送パターン" Then
                                MarketPlacePrimeShipPatternIdx = DtColm.Index

                            End If
                        Next

                        ' The stored value is a tab-separated list of pattern names, so "A<tab>B"
                        ' gives the array {"A", "B"}.
                        tmps = Drow("A").Split(vbTab)

                        ' Every grid row is visited. Its check cell is set to True or False rather
                        ' than only being set for matches, so rows checked before the load are
                        ' cleared when their pattern is not listed.
                        For Each DtRow As DataGridViewRow In DtGrid_ShipGroup.Rows

                            ' Array.IndexOf compares the pattern cell value with each name using
                            ' Equals. With the list {"A", "B"}, a row whose pattern is "B" gets
                            ' True and a row with "C" gets False.
                            If Array.IndexOf(tmps, DtRow.Cells(MarketPlacePrimeShipPatternIdx).Value) <> -1 Then
                                DtRow.Cells(MarketPlacePrimeShipGroupIdx).Value = True
                            Else
                                DtRow.Cells(MarketPlacePrimeShipGroupIdx).Value = False
                            End If
                        Next

                    End If

                Next

            End If

            ' Reached only when no exception was thrown, including when the table could not be
            ' read.
            MessageBox.Show("予備エリアから取り出しました。", "完了通知", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch exc As Exception
            ' Shows the full exception text and writes it to the error log, and the completion
            ' message is skipped.
            MsgBox(exc.ToString)
            UtilSymeren.ErrorLog(exc.ToString, False)
        Finally
            ' Restores the normal cursor after both success and failure.
            Cursor = Cursors.Default
        End Try


    End Sub

End Class
End Namespace
