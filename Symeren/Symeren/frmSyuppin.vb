' Drives a listing-entry form. On load, the fields are set for the isFBA mode or for
' self-shipping. When the form is first shown, every stored GoodsInfo row goes into objcolGoods,
' each SKU is recorded in TempSKU under the current PCID, and the last entry is displayed. The
' search button turns the typed code into Output and IdType, then runs Search on a separate STA
' thread while the form keeps pumping messages until the search finishes or TimeOut seconds pass.
' Afterwards the handler reads objGoodsOutLine, objGoodsOtherSeller and TotalLowPrice as the
' search left them, sets the warning labels, and applies the Parameters.SyuppinLimit thresholds
' and the banned-ASIN list, disabling save when listing is blocked.
Imports System.Text.RegularExpressions
Imports System.Xml.Serialization

Imports System.Threading

Namespace Symeren
Partial Public Class frmSyuppin
    Inherits System.Windows.Forms.Form


    ' FBAの場合True  自己発送の場合False をセットする

    ' 商品-コンディション (a-new, b-like new, c-very good, d-good, e-acceptable) 

    Public Sub New(ByVal _MainFrm As frmMain)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()

        MainFrm = _MainFrm

    End Sub


    Private Sub frmGoodInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objRequest As New Goods

        ' In isFBA mode the shipping price is fixed at "0", and the overseas-delivery choice and
        ' quantity are locked; the dangerous-goods button follows Parameters.DangerousFeed. The
        ' self-shipping branch clears the shipping price for entry, does not touch cmbOverSeaDeliv
        ' or numQuantity, and always disables the dangerous-goods button.
        If Me.isFBA Then
            Me.Text = "通常出品(FBA)"
            Me.lblFBAJikohassou.Text = "ＦＢＡ"
            Me.cmbOverSeaDeliv.SelectedIndex = 0
            Me.cmbOverSeaDeliv.Enabled = False
            Me.lblShippingPrice.Enabled = False
            Me.lblYenn.Enabled = False
            Me.txtShippingPrice.Text = "0"
            Me.txtShippingPrice.Enabled = False
            Me.lblQuantity.Enabled = False
            Me.numQuantity.Enabled = False

            If Parameters.DangerousFeed Then
                btnDangerous.Enabled = True
            Else
                btnDangerous.Enabled = False
            End If

        Else
            Me.Text = "通常出品（自己発送）"
            Me.lblFBAJikohassou.Text = "自己発送"
            Me.lblShippingPrice.Enabled = True
            Me.lblYenn.Enabled = True
            Me.txtShippingPrice.Text = ""
            Me.txtShippingPrice.Enabled = True
            Me.btnDangerous.Enabled = False
        End If

        'ApiTimeOut
        TimeOut = 600

        ' TimeOut is in seconds: the search wait loop adds it to Now, so 600 gives a ten-minute
        ' limit.
        InitScreen(True)

    End Sub

    Private Sub frmSyuppin_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        Dim dsData As DataSet
        Dim SQL As String

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        SQL = "Select * From GoodsInfo"
        ' Every GoodsInfo row is read, with no filter.
        dsData = UtilSymeren.ReadDB(SQL, "GoodsInfo")

        ' If ReadDB returns Nothing, no rows are loaded and TempSKU is left alone here; the count
        ' check further down then decides whether it is cleared.
        If Not dsData Is Nothing Then

            ' TempSKU rows for this PCID, the value from getPassword with single quotes doubled,
            ' are removed before being rebuilt from the rows below. Re-showing the form therefore
            ' does not pile up duplicate SKU entries for the same PCID.
            UtilSymeren.WriteDB("DELETE TempSKU.PCID FROM TempSKU WHERE (((TempSKU.PCID)='" + Replace(UtilSymeren.getPassword, "'", "''") + "'))")
            For ii As Integer = 0 To dsData.Tables(0).Rows.Count - 1

                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                objGoodsRegist = New GoodsRegist

                ' Columns are copied straight into the properties. Only Yobi is checked for DBNull
                ' and turned into "".
                With objGoodsRegist
                    .ProductId = dsData.Tables(0).Rows(ii).Item("ProductId")
                    .ExhibitPrice = dsData.Tables(0).Rows(ii).Item("ExhibitPrice")
                    .SKU = dsData.Tables(0).Rows(ii).Item("SKU")
                    .Condition = dsData.Tables(0).Rows(ii).Item("Item-condition")
                    .Comment = dsData.Tables(0).Rows(ii).Item("Coment")
                    .PurchasePrice = dsData.Tables(0).Rows(ii).Item("PurchasePrice")
                    .Quantity = dsData.Tables(0).Rows(ii).Item("Quantity")
                    .AbroadShipping = dsData.Tables(0).Rows(ii).Item("AbroadShipping")
                    .CurrentPrice = dsData.Tables(0).Rows(ii).Item("CurrentPrice")
                    .ExhibitRanking = dsData.Tables(0).Rows(ii).Item("ExhibitRanking")
                    .ExhibitQuantity = dsData.Tables(0).Rows(ii).Item("ExhibitQuantity")
                    .ExhibitDate = dsData.Tables(0).Rows(ii).Item("ExhibitDate")
                    .ProuctIdType = dsData.Tables(0).Rows(ii).Item("ProductIdType")
                    .NotPriceChange = dsData.Tables(0).Rows(ii).Item("NotPriceChange")
                    .ProuctIdType = dsData.Tables(0).Rows(ii).Item("ProductIdType")
                    .NotPriceChange = dsData.Tables(0).Rows(ii).Item("NotPriceChange")
                    .LowPrice = dsData.Tables(0).Rows(ii).Item("LowPrice")
                    .HighPrice = dsData.Tables(0).Rows(ii).Item("HighPrice")

                    If Me.isFBA Then
                        .Media = "FBA"
                    Else
                        .Media = ""
                    End If

                    .Yobi = IIf(IsDBNull(dsData.Tables(0).Rows(ii).Item("Yobi")), "", dsData.Tables(0).Rows(ii).Item("Yobi"))
                End With

                ' GoodsInfo is built from the registration and then exposes the outline,
                ' other-seller and registration parts. objGoodsRegist is reassigned from it, so
                ' the TempSKU insert below uses the object that GoodsInfo holds.
                objGoodsInfo = New GoodsInfo(objGoodsRegist)
                With objGoodsInfo
                    objGoodsOutLine = .GoodsOutline
                    objGoodsOtherSeller = .GoodsOtherSeller
                    objGoodsRegist = .GoodsRegist

                    objcolGoods.add(objGoodsInfo)

                    ' Each loaded item adds one TempSKU row: the PCID, the SKU with quotes
                    ' doubled, and the GoodsRegist object's hash code as a number.
                    UtilSymeren.WriteDB("Insert Into TempSKU ([PCID], [SKU], [Hash]) Values ('" + Replace(UtilSymeren.getPassword, "'", "''") + "','" + Replace(objGoodsRegist.SKU, "'", "''") + "'," + CStr(objGoodsRegist.GetHashCode()) + ")")

                End With

            Next
        End If

        ' The entry that LastGoods returns is the one displayed. With nothing loaded, this PCID's
        ' TempSKU rows are deleted again so no stale entries remain.
        If objcolGoods.Count > 0 Then
            '最新の情報を取得
            objGoodsInfo = objcolGoods.LastGoods

            Call DispData(objGoodsInfo)
        Else
            UtilSymeren.WriteDB("DELETE TempSKU.PCID FROM TempSKU WHERE (((TempSKU.PCID)='" + Replace(UtilSymeren.getPassword, "'", "''") + "'))")
        End If

        ' Lets queued window messages run before the help texts and button states are filled in.
        Application.DoEvents()

        Call SetComment()

        btnDispChange()

        '-- カーソルを砂時計からデフォルトに戻す
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Copies the ten configured help texts, Comment1 through Comment10, into the matching txtHelp
    ''' boxes.
    ''' </summary>
    Private Sub SetComment()
        txtHelp1.Text = Parameters.Comment1
        txtHelp2.Text = Parameters.Comment2
        txtHelp3.Text = Parameters.Comment3
        txtHelp4.Text = Parameters.Comment4
        txtHelp5.Text = Parameters.Comment5
        txtHelp6.Text = Parameters.Comment6
        txtHelp7.Text = Parameters.Comment7
        txtHelp8.Text = Parameters.Comment8
        txtHelp9.Text = Parameters.Comment9
        txtHelp10.Text = Parameters.Comment10

    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click

        Dim ISBNtext As String
        Dim LimitedPrice As Boolean = False
        Dim LimitedSyuppinList As Boolean = False
        Dim isOverApiTimeOut As Boolean

        ' The wait loop below calls Application.DoEvents, so a second click could enter this
        ' handler again while a search is running. isSearching makes such a click do nothing until
        ' the Finally block clears the flag.
        If Not isSearching Then

            Label8.Visible = False
            Label9.Visible = False
            Me.lblBigProduct.Visible = False
            lblOldMagazine.Visible = False

            ' Starts far above any threshold, so the price limits below fire only if something
            ' lowers TotalLowPrice before the checks.
            Me.TotalLowPrice = 999999999

            '初期値Warning
            Dim SellOff As String = "Warning"
            Dim Selling As Integer = 0
            Dim SellingProduct As Integer = 0

            ' The dimension and weight limits default to 999,999,999 so they never trigger when no
            ' SyuppinLimit is configured.
            Dim Length As Double = 9.99999999E+08
            Dim weight As Double = 9.99999999E+08
            Dim Width As Double = 9.99999999E+08
            Dim Height As Double = 9.99999999E+08
            Try
                Dim strSyuppinLimit As String = Parameters.SyuppinLimit

                If strSyuppinLimit <> "" Then
                    ' SyuppinLimit holds seven tab-separated fields: mode, minimum price, product
                    ' price threshold, three-side total, weight, shortest side and longest side.
                    ' For example, "Stop\t300\t1000\t100\t2000\t30\t50" gives SellOff "Stop",
                    ' Selling 300, SellingProduct 1000, Length 100. A short or non-numeric list
                    ' throws at the first bad field. The exception is swallowed, so fields already
                    ' assigned keep their new values and the rest keep their defaults.
                    Dim syuppin() As String = strSyuppinLimit.Split(vbTab)
                    SellOff = syuppin(0)
                    Selling = syuppin(1)
                    SellingProduct = syuppin(2)
                    Length = syuppin(3)
                    weight = syuppin(4)
                    Width = syuppin(5)
                    Height = syuppin(6)
                End If
            Catch ex As Exception
            End Try


            Try

                isSearching = True

                Me.txtISBN.Enabled = False

                ISBNtext = Me.txtISBN.Text.Trim()

                ' Hyphens are dropped only when what remains is all digits. A hyphenated code
                ' ending in X keeps its hyphens and usually ends up as IdType 3.
                Dim ch As String = Replace(ISBNtext, "-", "")
                If IsNumeric(ch) Then
                    ISBNtext = ch
                End If


                If ISBNtext = "" Then
                    MessageBox.Show("ISBN番号は、必須入力です。必ず入力して下さい。", "入力エラー", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else

                    Dim patt As String = "[A-Z0-9]{10}"   '正規表現パターン
                    Dim reg As New Regex(patt)

                    ' The branch order matters. A 13-digit "978" code is caught before the generic
                    ' 13-digit case. Example: "9784123456789" becomes "412345678" followed by
                    ' ConvISBN("412345678"), and the text box is rewritten. Only the first three
                    ' branches rewrite txtISBN.
                    If ISBNtext.Length = 13 AndAlso ISBNtext.StartsWith("978") Then
                        IdType = 1
                        Output = Mid(ISBNtext, 4, 9) + ConvISBN(Mid(ISBNtext, 4, 9))
                        Me.txtISBN.Text = Output
                    ElseIf (ISBNtext.Length = 10 AndAlso Strings.Right(ISBNtext, 1) = "*") Or (ISBNtext.Length = 10 AndAlso Strings.Right(ISBNtext, 1) = "x") Then
                        IdType = 1
                        Output = Mid(ISBNtext, 1, 9) + "X"
                        Me.txtISBN.Text = Output
                    ElseIf ISBNtext.Length = 8 AndAlso IsNumeric(ISBNtext) Then
                        IdType = 1
                        Output = "4" + ISBNtext + ConvISBN("4" + ISBNtext)
                        Me.txtISBN.Text = Output
                    ElseIf ISBNtext.Length = 13 AndAlso IsNumeric(ISBNtext) Then
                        IdType = 2
                        Output = ISBNtext
                    ElseIf ISBNtext.Length = 12 AndAlso IsNumeric(ISBNtext) Then
                        IdType = 2
                        Output = ISBNtext
                    ElseIf reg.IsMatch(ISBNtext) Then
                        IdType = 1
                        Output = ISBNtext
                    Else
                        Output = ISBNtext
                        IdType = 3
                    End If

                    Condition = Me.cmbCondition.SelectedIndex
                    Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

                    'ボタン無効
                    Me.btnSave.Enabled = False

                    Call InitScreen(False)

                    Call UtilSymeren.ErrorLog("[btnSearch_Click] input:" + Output + ", IdType:" + IdType.ToString + ", Condition:" + Condition.ToString, True)

                    '検索スレッドキック
                    sercher = New System.Threading.Thread(AddressOf Search)
                    ' The search thread is started in STA mode, and the UI thread waits for it in
                    ' the loop below instead of blocking.
                    sercher.SetApartmentState(System.Threading.ApartmentState.STA)
                    sercher.Start()

                    isFinishSerch = False
                    Dim TimeOutTime As DateTime = Now
                    TimeOutTime = TimeOutTime.AddSeconds(TimeOut)

                    ' The loop pumps messages every 100 ms so the form stays responsive. It ends
                    ' when the search reports completion, the thread has ended or the time is up.
                    While True
                        If Now > TimeOutTime Then
                            Exit While
                        End If
                        ' A thread that has already ended also sets isOverApiTimeOut. That
                        ' suppresses the timeout dialog, so the dialog appears only when the
                        ' wall-clock limit passed while the thread was still running.
                        If isFinishSerch Or Not sercher.IsAlive Then
                            If Not sercher.IsAlive Then
                                isOverApiTimeOut = True
                            End If
                            Exit While
                        End If
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    End While

                    ' Abort is called whenever the search did not report completion, whether the
                    ' time ran out or the thread had already stopped.
                    If Not isFinishSerch Then
                        sercher.Abort()
                        If Not isOverApiTimeOut Then

                            MessageBox.Show("検索タイムアウト。" + vbCr + "長時間アマゾンから応答がありませんでした。" + vbCr + "再度検索ボタンを押してください。", "処理確認", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        End If
                    End If

                    Me.txtSKU.Enabled = True
                    ' Label8 is shown when the title contains any of these edition or bonus words.
                    ' Single-character "付" matches very broadly.
                    If txtTitle.Text.Contains("初回") Or txtTitle.Text.Contains("限定") Or txtTitle.Text.Contains("特典") Or txtTitle.Text.Contains("コレクターズ・エディション") Or txtTitle.Text.Contains("同梱") Or txtTitle.Text.Contains("付") Then
                        Label8.Visible = True
                    End If

                    If objGoodsOtherSeller IsNot Nothing Then
                        ' When the other-seller data exists and its status string is anything
                        ' other than "Success", Label9 is shown.
                        If objGoodsOtherSeller.GetLowestOfferListingsForASINStatus <> "Success" Then
                            Label9.Visible = True
                        End If
                    End If

                    If objGoodsOutLine IsNot Nothing Then
                        ' The big-product label needs only one value over its bound. A package of
                        ' 30 × 20 × 10 weighing 500 stays hidden, while a height of 25 alone shows
                        ' it.
                        If objGoodsOutLine.PackageHeight > 20 Or _
                           objGoodsOutLine.PackageLength > 45 Or _
                           objGoodsOutLine.PackageWidth > 35 Or _
                           objGoodsOutLine.PackageWeight > 9000 Then

                            Me.lblBigProduct.Visible = True
                        Else
                            Me.lblBigProduct.Visible = False
                        End If

                    End If

                    If objGoodsOutLine IsNot Nothing Then
                        If objGoodsOutLine.Binding IsNot Nothing Then
                            If objGoodsOutLine.Binding.Contains("magazine") Then

                                ' The magazine test is case-sensitive, and the label is shown once
                                ' the publication date is more than 3500 days old. An unparsable
                                ' PublicationDate throws into the Catch below, which ends this
                                ' handler's checks.
                                Dim dtPublication As Date = Date.Parse(objGoodsOutLine.PublicationDate)
                                Dim dtPublicationNext As Date = dtPublication.AddDays(3500)
                                If dtPublicationNext < Now Then
                                    lblOldMagazine.Visible = True
                                Else
                                    lblOldMagazine.Visible = False
                                End If
                            Else
                                lblOldMagazine.Visible = False
                            End If
                        End If
                    End If

                    ' The price checks run in two tiers. Below Selling always limits. Otherwise,
                    ' below SellingProduct limits only if a size or weight rule also matches.
                    ' "Warning" shows a caution; any other SellOff value shows the cannot-list
                    ' error.
                    If Me.TotalLowPrice < Selling Then
                        LimitedPrice = True

                        If SellOff = "Warning" Then
                            MessageBox.Show("注意してください。" + vbCr + vbCr + "最安値が" + Selling.ToString() + "円未満です", "出品制限", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Else
                            MessageBox.Show("この商品は出品できません。" + vbCr + vbCr + "最安値が" + Selling.ToString() + "円未満です", "出品制限", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                    Else
                        If Me.TotalLowPrice < SellingProduct Then


                            Dim LengthInfo As New ArrayList
                            LengthInfo.Add(objGoodsOutLine.PackageLength)
                            LengthInfo.Add(objGoodsOutLine.PackageWidth)
                            LengthInfo.Add(objGoodsOutLine.PackageHeight)
                            ' After sorting, entry 0 is the shortest side and entry 2 the longest,
                            ' for comparison with Width and Height.
                            LengthInfo.Sort()

                            Dim strSellLimit As String

                            ' Only the first matching rule is reported. Example: with
                            ' SellingProduct 1000, Length 100 and a lowest price of 800, a 50 × 40
                            ' × 20 package sums to 110 ≥ 100 and is limited even if its weight
                            ' also exceeds the limit.
                            If objGoodsOutLine.PackageHeight + objGoodsOutLine.PackageLength + objGoodsOutLine.PackageWidth >= Length Then

                                strSellLimit = "最安値が" + SellingProduct.ToString + "円未満で、3辺の合計が" + CStr(Length) + "cm以上です"
                                LimitedPrice = True

                            ElseIf objGoodsOutLine.PackageWeight >= weight Then

                                strSellLimit = "最安値が" + SellingProduct.ToString + "円未満で、重さが" + CStr(weight) + "g以上です"
                                LimitedPrice = True

                            ElseIf LengthInfo(0) >= Width Then
                                strSellLimit = "最安値が" + SellingProduct.ToString + "円未満で、1番短い辺が" + CStr(Width) + "cm以上です"
                                LimitedPrice = True
                            ElseIf LengthInfo(2) >= Height Then
                                strSellLimit = "最安値が" + SellingProduct.ToString + "円未満で、1番長い辺が" + CStr(Height) + "cm以上です"
                                LimitedPrice = True
                            End If

                            If LimitedPrice Then
                                Dim strProduct As String
                                strProduct = vbCr + vbCr + "この商品のカタログ情報" + vbCr + _
                                                "重さ　" + CStr(objGoodsOutLine.PackageWeight) + " g" + vbCr + _
                                                "大きさ　" + CStr(objGoodsOutLine.PackageLength) + " x " + CStr(objGoodsOutLine.PackageWidth) + " x " + CStr(objGoodsOutLine.PackageHeight) + " cm"
                                If SellOff = "Warning" Then
                                    MessageBox.Show("注意してください。" + vbCr + vbCr + strSellLimit + strProduct, "出品制限", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                                Else
                                    MessageBox.Show("この商品は出品できません。" + vbCr + vbCr + strSellLimit + strProduct, "出品制限", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                End If
                            End If
                        End If
                    End If

                    ' The banned list uses exact ASIN equality, and the first match stops the loop
                    ' after one error dialog.
                    For Each strASIN As String In UtilSymeren.SyuppinLimitList
                        If objGoodsOutLine.ASIN = strASIN Then
                            '完全一致
                            LimitedSyuppinList = True
                            MessageBox.Show("この商品は出品禁止ASINに指定されています。" + vbCr + vbCr + "禁止ASIN " + objGoodsOutLine.ASIN, "出品制限", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit For
                        End If
                    Next

                    Me.txtPrice.Focus()
                    '-- カーソルを砂時計からデフォルトに戻す
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                End If

            Catch ex As System.Exception
                Call UtilSymeren.ErrorLog(ex.ToString, False)
                MsgBox(ex.ToString, vbOKOnly + vbCritical, "確認メッセージ")
            Finally
                ' This block also runs after the empty-input Exit Sub and after any exception, so
                ' the flag, cursor, ISBN box and save button are always restored.
                isSearching = False

                Me.Cursor = System.Windows.Forms.Cursors.Default

                Me.txtISBN.Enabled = True

                'ボタン有効
                Me.btnSave.Enabled = True
            End Try

            Try
                ' And binds tighter than Or, so save is disabled when a price or size limit hit in
                ' exactly "Stop" mode, or when the ASIN is banned. In "Warning" mode the save
                ' button stays enabled.
                If (LimitedPrice And (SellOff = "Stop") Or LimitedSyuppinList) Then
                    'ボタン無効
                    Me.btnSave.Enabled = False

                    Me.txtISBN.Focus()
                End If
            Catch ex As Exception

            End Try
        End If

    End Sub
End Class
End Namespace
