' Loads saved settings from Parameters into the FBA settings form when it is shown, and builds the
' shipping-group grid. The Shown handler works in one pass: it shows a wait cursor, disables
' saving (and, when SystemName is 18, several group boxes), copies each setting into its control,
' then re-enables everything. Between steps it appends a full-width space to lblReadBar and calls
' Application.DoEvents, so the label grows like a progress bar and stays painted. Many settings
' also decide whether a dependent control is enabled. The constructor must receive the main form,
' which is kept in MainFrm.
Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent runs before MainFrm is assigned, so the designer controls exist before
    ''' anything else touches the form.
    ''' </summary>
    Public Sub New(ByVal _MainFrm As frmMain)
        InitializeComponent()
        MainFrm = _MainFrm
    End Sub

    ''' <summary>
    ''' Shown fires after the form is first painted, so the wait cursor and the growing lblReadBar
    ''' are visible while loading runs. Save stays disabled until loading ends, so a half-filled
    ''' form cannot be saved.
    ''' </summary>
    Private Sub frmEnvironment_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        Cursor = Cursors.WaitCursor
        btnSave.Enabled = False

        ' For SystemName 18 these groups are made visible but locked during loading. They are
        ' unlocked again near the end of this handler.
        If SystemName = 18 Then
            GroupBox6.Enabled = False
            GroupBox7.Enabled = False
            GroupBox8.Enabled = False
            GroupBox9.Enabled = False
            GroupBox13.Enabled = False
            GroupBox6.Visible = True
            GroupBox7.Visible = True
            GroupBox8.Visible = True
            GroupBox9.Visible = True
            GroupBox13.Visible = True
        End If
        If SystemName = 14 Then
            GroupBox10.Visible = False
        End If

        lblReadBar.Text = "読み取り中"
        lblReadBar.Text += "　"
        Application.DoEvents()


        ' An empty strA selects the first list entry instead. This needs cmbSend to have at least
        ' one item, or Items(0) throws.
        If Parameters.strA = "" Then
            cmbSend.SelectedItem = cmbSend.Items(0)
        Else
            cmbSend.Text = Parameters.strA
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()

        ' With implicit conversion, 0 means "unset" here and shows the standard SMTP port 25. Any
        ' other value is shown as stored.
        If Parameters.intB = 0 Then
            txtSMTPPort.Text = 25
        Else
            txtSMTPPort.Text = Parameters.intB
        End If


        '前日比価格Ｐ
        lblReadBar.Text += "　"
        Application.DoEvents()
        If IsNumeric(Parameters.strD) = True Then
            If Parameters.strD = "" Then
            Else
                cmbP.Text = Parameters.strD
            End If
        End If
        '前日比価格円
        cmbEn.Text = Parameters.intC.ToString
        '前日比価格％解除
        If Parameters.bolD = True Then
            chkOffP.Checked = True
        Else
            chkOffP.Checked = False
            cmbP.Enabled = False
        End If
        '前日比価格円解除
        lblReadBar.Text += "　"
        Application.DoEvents()
        If Parameters.bolE = True Then
            chkOffEn.Checked = True
        Else
            chkOffEn.Checked = False
            cmbEn.Enabled = False
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        'UP/DOWN品
        If Parameters.isUpConditionOnly = True Then
            chkUpConditionOnly.Checked = True
            cmbUpConditionOnlyPercent.Text = Parameters.UpConditionOnlyPercent
        Else
            chkUpConditionOnly.Checked = False
            cmbUpConditionOnlyPercent.Text = 30
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        If Parameters.isDownConditionOnly = True Then
            chkDownConditionOnly.Checked = True
        Else
            chkDownConditionOnly.Checked = False
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        ' Yen and percent are kept mutually exclusive. The chosen mode gets the stored value, and
        ' the other is zeroed. Only the yen mode disables ComboBox2; the percent mode leaves
        ' cmbKaYen disabled.
        If Parameters.isKaYen = True Then
            chkKaYen.Checked = True
            cmbKaYen.Enabled = True
            cmbKaYen.Text = Parameters.KaYen
            chkKaPercent.Checked = False
            ComboBox2.Text = 0
            ComboBox2.Enabled = False
        Else
            chkKaYen.Checked = False
            cmbKaYen.Enabled = False
            cmbKaYen.Text = 0
            chkKaPercent.Checked = True
            chkKaPercent.Enabled = True
            ComboBox2.Text = Parameters.KaPercent
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        ' 領収証追加
        chkRyosyusyo.Checked = Parameters.isRyosyusyo
        txtRyosyusyo.Text = Parameters.Ryosyusyo

        txtNohinsho.Text = Parameters.Nohinsho

        lblReadBar.Text += "　"
        Application.DoEvents()
        ' Empty strings mean "never saved" and fall back to A4 and the listed default type.
        If Parameters.NohinshoSize = "" Then
            cmbNohinsyoSize.SelectedItem = "A4"
        Else
            cmbNohinsyoSize.SelectedItem = Parameters.NohinshoSize
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        If Parameters.NohinshoType = "" Then
            cmbNohinsyoType.SelectedItem = "従来式"
        Else
            cmbNohinsyoType.SelectedItem = Parameters.NohinshoType
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        cmbPickingIndex.SelectedItem = Parameters.PickingIndex
        ' A width of 0 is treated as unset and shown as 1. Any stored value must lie within the
        ' NumericUpDown's Minimum and Maximum, or the assignment throws.
        If Parameters.PickingTanaWidth = 0 Then
            nmcPickingTanaWidth.Value = 1
        Else
            nmcPickingTanaWidth.Value = Parameters.PickingTanaWidth
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()

        '２回目のチェックで、下限チェックを無視しない
        If ckbSecandPriceChk.Checked = True Then
            ckbHighUnderLimitNoIgnore.Enabled = True
            ckbHighUnderLimitNoIgnore.Checked = Parameters.isHighUnderLimitNoIgnore
        Else
            ckbHighUnderLimitNoIgnore.Enabled = False
            ckbHighUnderLimitNoIgnore.Checked = Parameters.isHighUnderLimitNoIgnore
        End If

        ' 大型店を無視
        ckbIgnoreBigShop.Checked = Parameters.isBigShop
        ' The limit box is editable and filled only when the big-shop option is on. Otherwise it
        ' keeps whatever text it had.
        If ckbIgnoreBigShop.Checked = True Then
            cmbHightEvaluationLimit.Enabled = True
            cmbHightEvaluationLimit.Text = Parameters.HightEvaluationLimit
        Else
            cmbHightEvaluationLimit.Enabled = False
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()

        ' 低評価カート利用不可
        ckbIgnoreLowRating.Checked = Parameters.isLowRating
        ' When the low-rating option is off, the limit box is disabled and reset to 70.
        If ckbIgnoreLowRating.Checked = True Then
            cmbLowRatingLimit.Enabled = True
            cmbLowRatingLimit.Text = Parameters.LowRatingLimit
        Else
            cmbLowRatingLimit.Enabled = False
            cmbLowRatingLimit.Text = "70"
        End If


        ' アマゾン除外
        Select Case Parameters.AmazonIgnore
            Case 0
                cmbAmazonIgnore.SelectedItem = "除外しない"
            Case 1
                cmbAmazonIgnore.SelectedItem = "除外する"
            Case 2
                cmbAmazonIgnore.SelectedItem = "ランク上位なら除外"
        End Select

        lblReadBar.Text += "　"
        Application.DoEvents()
        txtFBALowPrice.Text = Parameters.FBALowPrice
        txtLowMarketPrice.Text = Parameters.MarketPlacePrimeLowPrice

        cmbBoosterLevel.Text = Parameters.BoosterLevel

        lblReadBar.Text += "　"
        Application.DoEvents()
        chkCartNotPriceChange.Checked = Parameters.isCartNotPriceChange
        chkUsedCartYen.Checked = Parameters.isUsedCartYen
        cmbUsedCartYen.Text = Parameters.UsedCartYen
        chkUsedCartPercent.Checked = Parameters.isUsedCartPercent
        cmbUsedCartPercent.Text = Parameters.UsedCartPercent

        lblReadBar.Text += "　"
        Application.DoEvents()
        chkCartNewYen.Checked = Parameters.isNewCartYen
        chkCartNewPercent.Checked = Parameters.isNewCartPercent
        cmbCartNewYen.Text = Parameters.NewCartYen
        cmbCartNewPercent.Text = Parameters.NewCartPercent

        lblReadBar.Text += "　"
        Application.DoEvents()
        chkAmazonCartYen.Checked = Parameters.isAmazonCartYen
        chkAmazonCartPercent.Checked = Parameters.isAmazonCartPercent
        cmbAmazonCartYen.Text = Parameters.AmazonCartYen
        cmbAmazonCartPercent.Text = Parameters.AmazonCartPercent

        lblReadBar.Text += "　"
        Application.DoEvents()
        txtSouryouBook.Text = Parameters.SouryouBook
        txtSouryouMusic.Text = Parameters.SouryouMusic
        txtSouryouDVD.Text = Parameters.SouryouDVD
        txtSouryouVideo.Text = Parameters.SouryouVideo
        txtSouryouOther.Text = Parameters.SouryouOther

        lblReadBar.Text += "　"
        Application.DoEvents()
        chkSinpinNotPriceChange.Checked = Parameters.isSinpinNotPriceChange
        chkHoboSinpinNotPriceChange.Checked = Parameters.isHoboSinpinNotPriceChange

        ' Slots 0 to 2 hold three ship-method and carrier pairs. Only slot 0 is shown in the
        ' controls here.
        otherShipMethodName(0) = Parameters.ShipMethod
        otherShipMethodName(1) = Parameters.ShipMethod2
        otherShipMethodName(2) = Parameters.ShipMethod3
        otherDeliveryName(0) = Parameters.ShipCompany
        otherDeliveryName(1) = Parameters.ShipCompany2
        otherDeliveryName(2) = Parameters.ShipCompany3
        txtShipMethod.Text = otherShipMethodName(0)
        ' The carrier items are appended rather than replacing the list, so the list holds them
        ' once only if this handler runs once.
        cmbShipCompany.Items.Add(CARRIER_OTHER)
        cmbShipCompany.Items.Add(CARRIER_YAMATO)
        cmbShipCompany.Items.Add(CARRIER_JAPANPOST)
        cmbShipCompany.Items.Add(CARRIER_SAGAWA)
        ' A null or empty first carrier shows CARRIER_OTHER.
        cmbShipCompany.Text = If(String.IsNullOrEmpty(otherDeliveryName(0)), CARRIER_OTHER, otherDeliveryName(0))

        lblReadBar.Text += "　"
        Application.DoEvents()
        lblReadBar.Text += "　"
        Application.DoEvents()

        ' If the combo text is still empty after that, the literal fallback is applied.
        If cmbShipCompany.Text = "" Then
            cmbShipCompany.Text = "その他"
        End If
        ckbPhonePrint.Checked = Parameters.isLabelPhonePrint

        txtOrderMailTitle.Text = Parameters.OrderMailTitle
        txtShippingMailTitle.Text = Parameters.ShippingMailTitle

        lblReadBar.Text += "　"
        Application.DoEvents()


        ' 下位価格出品者削除
        chkUnderPriceSiire.Checked = Parameters.isUnderPriceSiire
        ' The threshold text is shown only while the option is on. Otherwise it is blanked, so
        ' stale values are not displayed.
        If chkUnderPriceSiire.Checked = True Then
            txtUnderPriceSiire.Text = Parameters.UnderPriceSiire
        Else
            txtUnderPriceSiire.Text = ""
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        chkFbaOnly.Checked = Parameters.isFBAOnly


        chkNotFbaOnly.Checked = Parameters.isNotFBAOnly
        txtNotFBAOnly.Text = Parameters.NotFBAOnly
        ' Unchecking both disables and clears the text box, even though a value was just loaded
        ' into it.
        If chkNotFbaOnly.Checked = True Then
            txtNotFBAOnly.Enabled = True
        Else
            txtNotFBAOnly.Enabled = False
            txtNotFBAOnly.Text = ""
        End If

        lblReadBar.Text += "　"
        Application.DoEvents()
        ckbDangerousFeed.Checked = Parameters.DangerousFeed
        cmbSupplierDeclaredDGHZRegulation.Text = Parameters.SupplierDeclaredDGHZRegulation
        ' An empty regulation value falls back to the listed default text.
        If cmbSupplierDeclaredDGHZRegulation.Text = "" Then
            cmbSupplierDeclaredDGHZRegulation.Text = "該当なし"
        End If

        chkCvs.Checked = Parameters.isNotCVS 'コンビニ除外
        chkCod.Checked = Parameters.isNotCOD '代引き除外

        lblReadBar.Text += "　"
        Application.DoEvents()
        chkRemoveUsed.Checked = Parameters.isRemoveUsed

        ' The checkbox caption is built from the text of whichever delivery tab is selected when
        ' the form opens.
        Dim TabName As String = Me.tbpDelivCompGreet.SelectedTab.Text
        Me.ckbDeliveryAuto.Text = TabName + "を標準として設定する。"

        ' An unset (0) or first delivery number is normalized to 1 and checked as the default.
        If Me.intDeliverNo = 1 Or Me.intDeliverNo = 0 Then
            Me.ckbDeliveryAuto.Checked = True
            Me.intDeliverNo = 1
        End If

        Dim strShipGroup As String
        Dim strSyuppinShipGroup As String

        strShipGroup = Parameters.ShipGroup
        strSyuppinShipGroup = Parameters.SyuppinShipGroup

        '読みだしたデータを表示

        ' 一旦空にしてから追加
        cmbShipGroup.Items.Clear()

        ' PaternCount counts only non-empty entries, so it matches the combo index. For example,
        ' ShipGroup "A<tab><tab>B" with SyuppinShipGroup "B" adds A and B and selects index 1. If
        ' nothing matches, the selection stays unset.
        Dim PaternCount As Integer = 0
        For Each value As String In strShipGroup.Split(ControlChars.Tab)
            If value <> "" Then
                cmbShipGroup.Items.Add(value)
                If value = strSyuppinShipGroup Then
                    cmbShipGroup.SelectedIndex = PaternCount
                End If

                PaternCount += 1
            End If
        Next value

        ' The warning is shown when regular runs are on, the interval is 29 or less, and the
        ' report period is none of the three listed choices. If txtRegular does not hold a number,
        ' CLng throws, and the empty Catch leaves the warning hidden.
        Try
            lblWarning.Visible = False

            If chbRegular.Checked = True Then
                If CLng(txtRegular.Text) <= 29 Then
                    If Not cmbTeikiReport.SelectedItem = "１５分" Then
                        If Not cmbTeikiReport.SelectedItem = "３０分" Then
                            If Not cmbTeikiReport.SelectedItem = "１時間" Then
                                lblWarning.Visible = True
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

        ' Loading is finished here, so saving and the groups locked for SystemName 18 are
        ' re-enabled, and the progress label is cleared.
        btnSave.Enabled = True
        If SystemName = 18 Then
            GroupBox6.Enabled = True
            GroupBox7.Enabled = True
            GroupBox8.Enabled = True
            GroupBox9.Enabled = True
            GroupBox13.Enabled = True
        End If

        lblReadBar.Text = ""
        Cursor = Cursors.Default
        Application.DoEvents()


        ' The grid gets an editable checkbox column and a read-only name column, so users can
        ' toggle only the checkbox.
        Dim newCheckBoxColumn As New DataGridViewCheckBoxColumn()
        Dim newButtonTextColumn As New DataGridViewTextBoxColumn()


        newCheckBoxColumn.Name = "マケプレ配送"
        newCheckBoxColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
        DtGrid_ShipGroup.Columns.Add(newCheckBoxColumn)

        newButtonTextColumn.Name = "配送パターン"
        newButtonTextColumn.ReadOnly = True
        DtGrid_ShipGroup.Columns.Add(newButtonTextColumn)

        ' A ship group is checked when it appears exactly, with case-sensitive matching, in
        ' MarketPlacePrimeShipGroup. For example, ShipGroup "A<tab>B" with
        ' MarketPlacePrimeShipGroup "B" gives rows (False, A) and (True, B). Empty entries produce
        ' no row.
        Dim MarketPlacePrimeShipGroupArray = (Parameters.MarketPlacePrimeShipGroup.Split(ControlChars.Tab))

        For Each value As String In Parameters.ShipGroup.Split(ControlChars.Tab)
            Dim CheckValue = False
            If String.IsNullOrEmpty(value) = False Then
                If Array.IndexOf(MarketPlacePrimeShipGroupArray, value) <> -1 Then
                    CheckValue = True
                Else
                    CheckValue = False
                End If
                DtGrid_ShipGroup.Rows.Add(CheckValue, value)
            End If

        Next value

    End Sub

End Class
End Namespace
