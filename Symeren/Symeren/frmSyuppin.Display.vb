' Fills the listing form from product lookup results and resets it between entries.
' DispGoodsOutLine, DispGoodsExhibit and SellerExhibitDisp send every write through setCtrl, which
' uses Me.Invoke so that SetText runs on the thread that owns the form. DispGoodsDetail,
' InitScreen and the event handlers set control properties directly, so they belong on the UI
' thread. InitScreen clears every field the display routines fill and reloads defaults from
' dbEnvironment.Environment and Parameters, keeping the default comment and purchase price in the
' strComment and intDefBuyPrice fields. Function keys insert stock comment text or hand off to
' btnCls_Click and btnSave_Click.
Imports System.IO
Imports System.Net
Imports Symeren.DataBase

Namespace Symeren
Partial Public Class frmSyuppin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The signature matches SetText, so setCtrl can pass it to Invoke with an Object array holding
    ''' the value and the target control.
    ''' </summary>
    Private Delegate Sub setTextCallback(ByVal obj As Object, ByVal Ctrl As Control)

    '出品詳細情報集計
    Private Sub DispGoodsDetail(objGoodsDetail As GoodsRegist)

        ' Writes a saved listing back into the editable fields directly, without setCtrl, so it
        ' must run on the UI thread; a Nothing argument leaves the form untouched.
        If objGoodsDetail Is Nothing = False Then

            With objGoodsDetail

                ' txtASIN further down is filled from the same ProductId.
                txtISBN.Text = .ProductId

                txtPrice.Text = .ExhibitPrice

                txtSKU.Text = .SKU

                txtMyTotal.Text = .MyTotal

                txtMyTotalFBA.Text = .MyTotalFBA

                txtASIN.Text = .ProductId

                ' Condition codes 1 to 8 map to list positions 0 to 7, and codes 10 and 11 map to
                ' 8 and 9, so there is no slot for code 9; 9 or any other value selects position
                ' 3. Example: Condition 10 selects index 8.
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

                txtComment.Text = .Comment

                ' With the #,### pattern a purchase price of 12345 shows as 12,345, and 0 shows as
                ' an empty box.
                txtBuyPrice.Text = Format(.PurchasePrice, "#,###")

                numQuantity.Value = .Quantity

                ' NotPriceChange True selects the second entry of cmbChange and False the first.
                If .NotPriceChange = True Then
                    cmbChange.SelectedIndex = 1
                Else
                    cmbChange.SelectedIndex = 0
                End If

                ' Shipping codes 11 to 14 map to positions 0 to 3; any other code leaves the
                ' current selection as it was.
                Select Case .AbroadShipping
                    Case 11
                        cmbOverSeaDeliv.SelectedIndex = 0
                    Case 12
                        cmbOverSeaDeliv.SelectedIndex = 1
                    Case 13
                        cmbOverSeaDeliv.SelectedIndex = 2
                    Case 14
                        cmbOverSeaDeliv.SelectedIndex = 3
                End Select

                txtHighPrice.Text = .HighPrice

                txtLowPrice.Text = .LowPrice

                txtShippingPrice.Text = .getYobi("ShippingPrice")

                ' getYobi reads named extra values. An empty isNotCvs or isNotCod leaves that
                ' checkbox in its current state; otherwise only the value 1 checks it.
                If .getYobi("isNotCvs") <> "" Then
                    chkCvs.Checked = IIf(.getYobi("isNotCvs") = 1, True, False)
                End If

                If .getYobi("isNotCod") <> "" Then
                    chkCod.Checked = IIf(.getYobi("isNotCod") = 1, True, False)
                End If

                ' Matched against the items InitScreen loaded from Parameters.ShipGroup.
                cmbShipGroup.SelectedItem = .getYobi("ShipGroup")

            End With

        End If

    End Sub

    '出品中情報集計
    Private Sub DispGoodsExhibit(objGoodsOtherSeller As GoodsOtherSeller)

        ' Shows competing offers, with every control write marshalled through setCtrl; a Nothing
        ' argument leaves the form untouched.
        If objGoodsOtherSeller Is Nothing = False Then

            'オークション
            setCtrl(objGoodsOtherSeller.AnyQuantity, txtTotalUsed)
            ' Processes pending window messages so the used-count update can repaint before the
            ' seller rows are filled.
            System.Windows.Forms.Application.DoEvents()

            ' Every seller in the list is passed on, but SellerExhibitDisp only has rows for
            ' indexes 0 to 4, so sellers beyond the fifth are not shown.
            For i As Integer = 0 To objGoodsOtherSeller.OtherSellers.Count - 1

                SellerExhibitDisp(objGoodsOtherSeller.OtherSellers.Item(i), i)

            Next

            '出品中最安
            With objGoodsOtherSeller

                ' Cart labels are written only when a cart offer exists and its isCart is set;
                ' otherwise they keep what they held, which is empty after InitScreen. The text
                ' reads total(price+shipping) followed by ShowAmazonPoint's point text.
                If .CartNew IsNot Nothing _
                     AndAlso .CartNew.isCart Then

                    setCtrl(.CartNew.Totalprice & "(" & .CartNew.Price & "+" & .CartNew.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(.CartNew.AmazonPoint), lblNewCart1)

                End If

                If .CartUsed IsNot Nothing _
                    AndAlso .CartUsed.isCart Then

                    setCtrl(.CartUsed.Totalprice & "(" & .CartUsed.Price & "+" & .CartUsed.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(.CartUsed.AmazonPoint), lblOldCart1)

                End If

            End With

        End If

    End Sub

    '出品者一覧情報集計
    Private Sub DispGoodsOutLine(objGoodsOutLine As GoodsOutline)

        ' Shows catalogue data and the product image, with every control write marshalled through
        ' setCtrl.
        With objGoodsOutLine

            ' Mid keeps at most the first 50 characters of the title; shorter titles pass
            ' unchanged.
            setCtrl(Mid(.Title, 1, 50), txtTitle)

            setCtrl(.Publisher, txtPublisher)

            setCtrl(.Author, txtAuthor)

            'ジャンル別の文字列セット
            If .Genre = "Book" Then
                ' The caption pair depends on Genre; a genre outside these six leaves both
                ' captions as they were.
                setCtrl("出版社", lblPublisher)
                setCtrl("著者", lblAuthor)
            ElseIf .Genre = "Video" Then
                setCtrl("スタジオ", lblPublisher)
                setCtrl("監督", lblAuthor)
            ElseIf .Genre = "Music" Then
                setCtrl("レーベル", lblPublisher)
                setCtrl("アーティスト", lblAuthor)
            ElseIf .Genre = "Video Games" Then
                setCtrl("メーカー", lblPublisher)
                setCtrl("プラットフォーム", lblAuthor)
            ElseIf .Genre = "Classic" Then
                setCtrl("レーベル", lblPublisher)
                setCtrl("アーティスト", lblAuthor)
            ElseIf .Genre = "Software" Then
                setCtrl("メーカー", lblPublisher)
                setCtrl("プラットフォーム", lblAuthor)
            End If

            'ダウンロード商品は出品者から
            If .ShippingState Like "*営業日*" Then
                ' Like with *営業日* matches any shipping state containing that text, and such states
                ' get the 出品者から prefix; other states are shown unchanged.
                setCtrl("出品者から" & .ShippingState, txtShipStatus)
            Else
                setCtrl(.ShippingState, txtShipStatus)
            End If

            ' The string compared here is how the default Date value formats in Japanese culture,
            ' so an unset publication date shows as empty.
            If .PublicationDate = "0001/01/01 0:00:00" Then
                setCtrl("", txtPublicationDate)
            Else
                setCtrl(.PublicationDate, txtPublicationDate)
            End If

            setCtrl(Format(.Price, "#,###"), txtFormattedPrice)

            ' A Rank of -1 blanks the box; other ranks get thousands separators, so 1234567
            ' becomes 1,234,567.
            If .Rank = -1 Then
                setCtrl("", txtSalesRank)
            Else
                setCtrl(Format(.Rank, "#,###"), txtSalesRank)
            End If

            setCtrl(.Genre, txtCategory)

            'Webclientインスタンスの生成
            Dim objWebClient As New WebClient

            ' An empty ImageURL skips the download and leaves picBook as it was.
            If objGoodsOutLine.ImageURL <> "" Then
                'パスの指定
                Dim strImageUrl As String = objGoodsOutLine.ImageURL
                ' The _SL75_ token in the URL is swapped for _SL500_; URLs without that token are
                ' fetched unchanged.
                If objGoodsOutLine.ImageURL.Contains("_SL75_") = True Then
                    strImageUrl = objGoodsOutLine.ImageURL.Replace("_SL75_", "_SL500_")
                End If

                ' Any failure to download or decode is swallowed, so a missing image just leaves
                ' the picture box unchanged.
                Try
                    'ファイルのデータをストリームにダウンロード
                    Using stream As Stream = objWebClient.OpenRead(strImageUrl)

                        Using srcImg As New System.Drawing.Bitmap(stream)

                            ' A Bitmap built from a stream needs that stream for its whole
                            ' lifetime, so the image is copied into a new Bitmap before both Using
                            ' blocks dispose the stream and the source.
                            Dim img As New System.Drawing.Bitmap(srcImg)

                            setCtrl(img, picBook)

                        End Using

                    End Using

                Catch objException As Exception

                End Try
            End If

            ' Reached whether or not the download failed, because the Try above catches every
            ' exception.
            objWebClient.Dispose()

            ' txtASIN is set last, after the image download has finished or failed.
            setCtrl(.ASIN, txtASIN)

        End With

    End Sub

    ''' <summary>
    ''' コントロールに値を設定する
    ''' </summary>
    ''' <param name="obj">値</param>
    ''' <param name="Ctrl">コントロール</param>
    ''' <remarks></remarks>
    Private Sub setCtrl(ByVal obj As Object, ByVal Ctrl As System.Windows.Forms.Control)
        ' Invoke blocks until SetText has run on the thread that owns the form, and runs it at
        ' once when already on that thread; the form's handle must exist for the call to work.
        Dim d As New setTextCallback(AddressOf SetText)

        Me.Invoke(d, New Object() {obj, Ctrl})

    End Sub

    ''' <summary>
    ''' Chooses what to set from the runtime type of obj: strings and numbers go to Text, an Image
    ''' goes only to a PictureBox, a Color goes to ForeColor, Nothing focuses a TextBox and a
    ''' Boolean enables or disables a TextBox. Any other type, or any pairing not listed, is
    ''' silently ignored, so a Decimal value is never shown. This is why callers pass Format
    ''' results, which are strings.
    ''' </summary>
    Private Sub SetText(ByVal obj As Object, ByVal Ctrl As Control)

        '結果をフォームのコントロールに書き込み
        If TypeOf (obj) Is String And TypeOf (Ctrl) Is System.Windows.Forms.Control Then
            Ctrl.Text = obj
        ElseIf TypeOf (obj) Is Integer And TypeOf (Ctrl) Is System.Windows.Forms.Control Then
            Ctrl.Text = obj
        ElseIf TypeOf (obj) Is Double And TypeOf (Ctrl) Is System.Windows.Forms.Control Then
            Ctrl.Text = obj
        ElseIf TypeOf (obj) Is Image And TypeOf (Ctrl) Is System.Windows.Forms.PictureBox Then
            DirectCast(Ctrl, System.Windows.Forms.PictureBox).Image = obj
        ElseIf TypeOf (obj) Is System.Drawing.Color And TypeOf (Ctrl) Is System.Windows.Forms.Control Then
            Ctrl.ForeColor = obj
        ElseIf obj Is Nothing And TypeOf (Ctrl) Is System.Windows.Forms.TextBox Then
            ' A Nothing value can only reach this branch, because TypeOf is False for Nothing in
            ' every earlier test.
            DirectCast(Ctrl, System.Windows.Forms.TextBox).Focus()
        ElseIf TypeOf (obj) Is Boolean And TypeOf (Ctrl) Is System.Windows.Forms.TextBox Then
            Ctrl.Enabled = obj
        End If

    End Sub

    '出品者別出品情報集計
    Private Sub SellerExhibitDisp(OtherSeller As OtherSeller, intRecNo As Integer)

        ' Record numbers 0 to 4 fill display rows 1 to 5, and any other number writes nothing.
        ' Because + binds tighter than &, a numeric Price of 1000 and ShippingPrice of 350 give
        ' text starting 1350(1000+350), followed by the point text.
        Select Case intRecNo
            Case 0
                setCtrl(OtherSeller.Price + OtherSeller.ShippingPrice & "(" & OtherSeller.Price & "+" & OtherSeller.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(OtherSeller.AmazonPoint), lblShipPrice1)
                setCtrl(OtherSeller.DispCondition, lblShipCondition1)
                setCtrl(OtherSeller.Feedback, lblShipRating1)
            Case 1
                setCtrl(OtherSeller.Price + OtherSeller.ShippingPrice & "(" & OtherSeller.Price & "+" & OtherSeller.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(OtherSeller.AmazonPoint), lblShipPrice2)
                setCtrl(OtherSeller.DispCondition, lblShipCondition2)
                setCtrl(OtherSeller.Feedback, lblShipRating2)
            Case 2
                setCtrl(OtherSeller.Price + OtherSeller.ShippingPrice & "(" & OtherSeller.Price & "+" & OtherSeller.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(OtherSeller.AmazonPoint), lblShipPrice3)
                setCtrl(OtherSeller.DispCondition, lblShipCondition3)
                setCtrl(OtherSeller.Feedback, lblShipRating3)
            Case 3
                setCtrl(OtherSeller.Price + OtherSeller.ShippingPrice & "(" & OtherSeller.Price & "+" & OtherSeller.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(OtherSeller.AmazonPoint), lblShipPrice4)
                setCtrl(OtherSeller.DispCondition, lblShipCondition4)
                setCtrl(OtherSeller.Feedback, lblShipRating4)
            Case 4
                setCtrl(OtherSeller.Price + OtherSeller.ShippingPrice & "(" & OtherSeller.Price & "+" & OtherSeller.ShippingPrice & ")" & MwsResultClient.ShowAmazonPoint(OtherSeller.AmazonPoint), lblShipPrice5)
                setCtrl(OtherSeller.DispCondition, lblShipCondition5)
                setCtrl(OtherSeller.Feedback, lblShipRating5)
        End Select

    End Sub

    ''' <summary>
    ''' Function keys reach this handler from child controls only when the form's KeyPreview is on.
    ''' </summary>
    Private Sub frmGoodsInfo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

            'F1＝定型文１入力
            Case System.Windows.Forms.Keys.F1

                ' F1 to F10 insert the matching txtHelp box's text at the caret of txtComment by
                ' rebuilding the whole string; any selected text is kept rather than replaced.
                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp1.Text)
                'F2＝定型文２入力
            Case System.Windows.Forms.Keys.F2

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp2.Text)
                'F3＝定型文３入力
            Case System.Windows.Forms.Keys.F3

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp3.Text)
                'F4＝定型文４入力
            Case System.Windows.Forms.Keys.F4

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp4.Text)
                'F5＝定型文５入力
            Case System.Windows.Forms.Keys.F5

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp5.Text)
                'F6＝定型文６入力
            Case System.Windows.Forms.Keys.F6

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp6.Text)
                'F7＝定型文７入力
            Case System.Windows.Forms.Keys.F7

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp7.Text)
                'F8＝定型文８入力
            Case System.Windows.Forms.Keys.F8

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp8.Text)
                'F9＝定型文９入力
            Case System.Windows.Forms.Keys.F9

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp9.Text)
                'F10＝定型文10入力
            Case System.Windows.Forms.Keys.F10

                txtComment.Text = txtComment.Text.Insert(txtComment.SelectionStart, txtHelp10.Text)
            Case System.Windows.Forms.Keys.F11
                ' F11 acts only when a title is shown. The confirmation defaults to No, and only
                ' Yes calls btnCls_Click.
                If txtTitle.Text.Trim <> "" Then
                    If MessageBox.Show("この出品データを削除しますか？" & vbNewLine & _
                "削除する場合は「はい」を、しない場合は「いいえ」を押してください。", "確認画面", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        Call btnCls_Click(sender, e)
                    End If

                End If
            Case System.Windows.Forms.Keys.F12
                ' F12 saves through btnSave_Click, passing on the key event's sender and
                ' arguments.
                Call btnSave_Click(sender, e)
        End Select

    End Sub

    Private Sub btnCommentCls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCommentCls.Click

        Try
            'テキストボックスクリア
            txtComment.Text = ""

        Catch objException As Exception

            ' Errors are both shown to the user and passed to UtilSymeren.ErrorLog.
            MsgBox(objException.ToString)
            Call UtilSymeren.ErrorLog(objException.ToString, False)

        End Try

    End Sub

    ''' <summary>
    ''' Resets the form for a new entry. With bolClsFlg True it also resets the ISBN, condition,
    ''' purchase price and CVS/COD checkboxes from the stored defaults; with False those keep their
    ''' current values, except the purchase price, which is still reset below.
    ''' </summary>
    Private Sub InitScreen(bolClsFlg As Boolean)

        '環境テーブルより、初期値となるコメントと
        '出品条件を取得し、フォームに表示
        With dbEnvironment.Environment

            ' strComment is only assigned when the flag is on, so with the flag off it keeps any
            ' earlier value.
            If .OCommentFlg = True Then             '出品コメント初期値使用有

                strComment = .OComment

            End If

            intDefBuyPrice = .BuyPrice          '出品デフォルト仕入価格

        End With

        If bolClsFlg = True Then


            txtISBN.Text = ""

            ' An unset condition of 0 selects position 2; other codes follow the same mapping as
            ' DispGoodsDetail, with code 9 and unknown codes falling to position 3.
            If dbEnvironment.Environment.Condition = 0 Then
                cmbCondition.SelectedIndex = 2
            Else

                Select Case dbEnvironment.Environment.Condition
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

            txtBuyPrice.Text = dbEnvironment.Environment.BuyPrice
        End If

        txtTitle.Text = ""
        txtPublisher.Text = ""
        txtAuthor.Text = ""
        txtShipStatus.Text = ""
        txtCategory.Text = ""
        txtPublicationDate.Text = ""
        txtFormattedPrice.Text = ""
        txtSalesRank.Text = ""
        picBook.Image = Nothing
        Me.Label8.Visible = False
        Me.lblBigProduct.Visible = False
        Me.lblOldMagazine.Visible = False
        txtTotalUsed.Text = ""

        txtASIN.Text = ""
        lblShipPrice1.Text = ""
        lblShipCondition1.Text = ""
        lblShipRating1.Text = ""
        lblShipPrice2.Text = ""
        lblShipCondition2.Text = ""
        lblShipRating2.Text = ""
        lblShipPrice3.Text = ""
        lblShipCondition3.Text = ""
        lblShipRating3.Text = ""
        lblShipPrice4.Text = ""
        lblShipCondition4.Text = ""
        lblShipRating4.Text = ""
        lblShipPrice5.Text = ""
        lblShipCondition5.Text = ""
        lblShipRating5.Text = ""
        lblNewCart1.Text = ""
        lblOldCart1.Text = ""

        txtPrice.Text = ""        '6 出品価格
        cmbChange.SelectedIndex = 0     '7 価格変更
        txtSKU.Text = ""                '8 SKU
        txtComment.Text = ""            '10 コメント
        txtBuyPrice.Text = ""           '11 仕入価格
        ' The string 1 is converted to the control's numeric Value.
        numQuantity.Value = "1"       '12 商品数量
        txtMyTotal.Text = ""            '13 マイ最安値
        txtLowPrice.Text = ""           '14 自動価格下限
        txtHighPrice.Text = ""          '15 自動価格上限
        txtMyTotalFBA.Text = ""         '16 マイ最安値(FBA)
        txtShippingPrice.Text = ""      '17 自動価格排送料

        ' The default comment replaces the cleared comment only when one has been loaded.
        If strComment <> "" Then
            txtComment.Text = strComment
        End If

        ' An intDefBuyPrice of 0 leaves the purchase price blank. When bolClsFlg is True, the
        ' environment BuyPrice assigned further down replaces this value.
        If intDefBuyPrice = 0 Then
            txtBuyPrice.Text = ""
        Else
            txtBuyPrice.Text = intDefBuyPrice
        End If

        ' Codes 0 and 11 both show the domestic-only entry; other codes leave the combo text
        ' unchanged.
        Select Case dbEnvironment.Environment.OOverSeaSelect

            Case 0, 11
                cmbOverSeaDeliv.Text = "１１　国内発送のみ配送可"
            Case 12
                cmbOverSeaDeliv.Text = "１２　アジア全域に配送可"
            Case 13
                cmbOverSeaDeliv.Text = "１３　アジア、北米、ヨーロッパ全域に配送可"
            Case 14
                cmbOverSeaDeliv.Text = "１４　海外全域に配送可"
        End Select


        If bolClsFlg = True Then

            txtISBN.Text = ""

            If dbEnvironment.Environment.Condition = 0 Then
                cmbCondition.SelectedIndex = 2
            Else

                Select Case dbEnvironment.Environment.Condition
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

            txtBuyPrice.Text = dbEnvironment.Environment.BuyPrice
            ' The checkbox defaults come from Parameters only on a full reset; otherwise they keep
            ' the state from the previous entry.
            chkCvs.Checked = Parameters.isNotCVS
            chkCod.Checked = Parameters.isNotCOD

        End If

        ' ShipGroup is a tab-separated list, and empty pieces, such as those from doubled or
        ' trailing tabs, are skipped.
        Dim strShipGroupList As String = Parameters.ShipGroup
        Dim defshipgroup As String = Parameters.SyuppinShipGroup

        Dim cnt As Integer
        Dim event_flg As Boolean
        cmbShipGroup.Items.Clear()
        cmbShipGroup.SelectedIndex = -1

        For Each strGroup In strShipGroupList.Split(CChar(vbTab))

            If strGroup <> "" Then
                cmbShipGroup.Items.Add(strGroup)

                event_flg = True

                ' cnt counts only added items, so it equals the new item's index. With A, empty, B
                ' and default B, B is added at index 1 and selected; if the default appears twice,
                ' the later one stays selected.
                If strGroup = defshipgroup Then
                    cmbShipGroup.SelectedIndex = cnt
                End If

                cnt += 1

            End If

        Next

        ' The group combo is enabled only outside FBA mode and when at least one group was loaded.
        If isFBA = False AndAlso event_flg <> False Then
            cmbShipGroup.Enabled = True
        Else
            cmbShipGroup.Enabled = False
        End If

        'デフォルトで高額商品のみ出品を有効にする
        Call HighPriceOnlyCheck()

    End Sub

    Private Sub frmGoodsInfo_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Each activation, including a return from another window, puts the caret back in the ISBN
        ' box.
        Me.txtISBN.Focus()
    End Sub

End Class
End Namespace
