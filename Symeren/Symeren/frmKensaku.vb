' Provides a search-and-edit window for listed goods. The user searches the local goods table by
' JAN, ISBN, SKU, title or ID, picks a result, unlocks the detail fields, and then either saves
' the edits to the marketplace upload and the local database or deletes the item. btnSearch_Click
' builds a WHERE clause and fills lstResult with Goods objects. Selecting one runs ResultDisp,
' which stores it in SelectedGoods, copies it into the detail controls and locks them.
' btnModfy_Click toggles that lock through isON, and the save and delete handlers act on
' SelectedGoods, then clear the screen so a fresh search is needed. Two history buttons share one
' text box to show matching lines from log files under the program's data folder.
Option Strict Off
Imports System.Security.Cryptography
Imports System.Text
Imports System.IO

Namespace Symeren
Public Class frmKensaku
    ''' <summary>
    ''' Raised by btnExhibit_Click with progress text after each upload or local update. It is
    ''' Shared, so handlers receive the messages of every instance.
    ''' </summary>
    Public Shared Event Message(ByVal Msg As String)
    ''' <summary>
    ''' Owning main form, set only by the second constructor. FormClosed clears its KensakuFrm
    ''' reference, and btnDelete_Click sends status text through it.
    ''' </summary>
    Private MainFrm As frmMain
    ''' <summary>
    ''' Goods currently shown in the detail fields. ResultDisp sets it from the list selection, and
    ''' the modify, save and delete handlers read and change it. It stays Nothing until a result is
    ''' selected, which those handlers check first.
    ''' </summary>
    Private SelectedGoods As Symeren.Goods
    ''' <summary>
    ''' Customer looked up by ResultDisp for the CustomerID of the selected goods.
    ''' </summary>
    Dim SelectedCustomer As Customer
    ''' <summary>
    ''' Reset to False before an edit upload and read afterwards to choose the completion message. A
    ''' True value leads to the message about the marketplace limiting rapid consecutive edits.
    ''' </summary>
    Public Shared isThrottled As Boolean
    ''' <summary>
    ''' Lock state for btnModfy_Click. False means the detail fields are locked and the next toggle
    ''' unlocks them; True means the next toggle locks them. ResultDisp sets it to False, and
    ''' ClearScreen sets it to True before calling the toggle.
    ''' </summary>
    Dim isON As Boolean
    Dim isCusON As Boolean

    ''' <summary>
    ''' Designer constructor. MainFrm is left unset.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    Public Sub New(ByVal _MainFrm As frmMain)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MainFrm = _MainFrm
    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Try
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub frmKensaku_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the main form's reference to this window once it has closed.
        MainFrm.KensakuFrm = Nothing
    End Sub

    Private Sub frmStock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ClearScreen also fills the ship group list. JAN mode is then selected, with its box
        ' focused for scanning.
        ClearScreen()
        rdoAll.Checked = True
        rdoJAN.Checked = True
        txtJAN.Focus()
    End Sub

    Private Sub btnSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        Dim strSql As String
        Dim SelectData As System.Data.DataSet = Nothing
        Dim iRow As Integer

        Try
            lstResult.Items.Clear()
            Call ClearScreen()
            ' Returns without a message when all five key boxes are blank.
            If txtISBN.Text.Trim = "" AndAlso txtSKU.Text.Trim = "" AndAlso txtTitle.Text.Trim = "" AndAlso txtID.Text.Trim = "" AndAlso txtJAN.Text = "" Then Exit Sub

            ' Each filled key replaces strSql with its own WHERE clause, so when several are
            ' filled the last one checked wins, in the order JAN, ISBN, SKU, ID. The title clause
            ' is appended instead of replacing. The radio buttons normally leave only one box
            ' enabled and the others cleared.
            If txtJAN.Text <> "" Then
                Dim Asin As String = ""
                ' Only a 13-digit numeric code is resolved to a product id through
                ' GoodsInfo.getASIN, and that result is what the query matches against
                ' [Product-id].
                If txtJAN.Text.Trim.Length = 13 AndAlso IsNumeric(txtJAN.Text.Trim) Then
                    Asin = GoodsInfo.getASIN(txtJAN.Text.Trim)
                End If
                ' A 10-character code is treated as an ISBN-10. It is copied into the ISBN box and
                ' ISBN mode is selected, so the ISBN branch below overwrites the clause built
                ' here.
                If txtJAN.Text.Trim.Length = 10 Then
                    txtISBN.Enabled = True
                    txtISBN.Text = txtJAN.Text
                    rdoISBN.Checked = True
                End If
                strSql = "Where [Product-id] = '" & ConvertComma(Asin) & "'"
            End If

            If txtISBN.Text <> "" Then
                ' A 13-digit ISBN is shortened to ISBN-10 form. Its first three characters are
                ' dropped, the next nine are kept, and ConvISBN appends the check character.
                ' Example: 9784101010014 gives the body 410101001 and the check 3, so the box
                ' becomes 4101010013.
                If txtISBN.Text.Trim.Length = 13 AndAlso IsNumeric(txtISBN.Text.Trim) Then
                    txtISBN.Text = Mid(txtISBN.Text.Trim, 4, 9) & ConvISBN(Mid(txtISBN.Text.Trim, 4, 9))
                ElseIf Microsoft.VisualBasic.Right(txtISBN.Text.Trim, 1) = "*" Then
                    txtISBN.Text = Mid(txtISBN.Text.Trim, 1, 9) & "X"
                End If
                strSql = "Where [Product-id] = '" & ConvertComma(txtISBN.Text.Trim) & "'"
            End If

            If txtSKU.Text <> "" Then
                ' SKU is a partial match, with the text anywhere inside the stored SKU.
                strSql = "Where SKU Like '%" & ConvertComma(txtSKU.Text.Trim) & "%'"
            End If

            If txtTitle.Text <> "" Then
                ' The title is a partial match, and its single quotes are doubled inline for the
                ' SQL literal.
                strSql &= "Where Title like '%" & txtTitle.Text.Trim.Replace("'", "''") & "%'"
            End If

            If txtID.Text <> "" Then
                ' Val parses the leading numeric part, so the ID is placed in the SQL as a number
                ' rather than a quoted string.
                strSql = "Where goods.GoodsId = " & Val(txtID.Text.Trim)
            End If

            ' The stock radios add a quantity condition: greater than zero for listed items, equal
            ' to zero for finished ones, and none for all. The SELECT prefix is added last because
            ' the steps above only build the WHERE part.
            If rdoSyuppintyu.Checked = True Then
                strSql &= " and goods.Quantity > 0"
                strSql = "Select goods.* FROM goods " & strSql
                SelectData = ReadDB(strSql, "goods")
            ElseIf rdoAll.Checked = True Then
                strSql = "Select goods.* FROM goods " & strSql
                SelectData = ReadDB(strSql, "goods")
            ElseIf rdoSyuppinsyuryo.Checked = True Then
                strSql &= " and goods.Quantity = 0"
                strSql = "Select goods.* FROM goods " & strSql
                SelectData = ReadDB(strSql, "goods")
            End If

            ' ReadDB returning Nothing is treated as no match.
            If SelectData Is Nothing Then
                MessageBox.Show("検索条件に該当するデータが存在しません。", "検索結果", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            For iRow = 0 To SelectData.Tables(0).Rows.Count - 1
                ' ShipGroup is copied out of the Yobi key/value text into its own property, so
                ' btnExhibit_Click can compare the combo with it directly.
                Dim Goods As Goods = New Goods(SelectData.Tables(0).Rows(iRow))
                Goods.ShipGroup = Goods.getYobi("ShipGroup")
                lstResult.Items.Add(Goods)
            Next
            ' Selecting the first row fires SelectedIndexChanged, which runs ResultDisp and fills
            ' the detail fields.
            If lstResult.Items.Count > 0 Then lstResult.SelectedIndex = 0
            btnPriceHistory.Enabled = True
            btnProcRecHistory.Enabled = True
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Computes the ISBN-10 check character for a 9-digit body. The digits are weighted 10 down to
    ''' 2, and the check is 11 minus the weighted sum mod 11, with 10 written as X and 11 as 0.
    ''' Example: 410101001 gives 40+9+0+7+0+5+0+0+2 = 63; 63 mod 11 = 8, and 11 − 8 = 3. A non-digit
    ''' in the body makes CInt throw.
    ''' </summary>
    Private Function ConvISBN(ByVal strIsbnNo As String) As String
        Dim Hanbetsu As Integer
        Hanbetsu = CInt(Mid(strIsbnNo, 1, 1)) * 10 _
                 + CInt(Mid(strIsbnNo, 2, 1)) * 9 _
                 + CInt(Mid(strIsbnNo, 3, 1)) * 8 _
                 + CInt(Mid(strIsbnNo, 4, 1)) * 7 _
                 + CInt(Mid(strIsbnNo, 5, 1)) * 6 _
                 + CInt(Mid(strIsbnNo, 6, 1) * 5)
        Hanbetsu += CInt(Mid(strIsbnNo, 7, 1)) * 4 _
                  + CInt(Mid(strIsbnNo, 8, 1)) * 3 _
                  + CInt(Mid(strIsbnNo, 9, 1)) * 2
        Dim HanbetsuKeisan As Integer = 11 - (Hanbetsu Mod 11)
        Dim ConvJan As String
        If HanbetsuKeisan = 10 Then
            ConvJan = "X"
        ElseIf HanbetsuKeisan = "11" Then
            ConvJan = "0"
        Else
            ConvJan = HanbetsuKeisan
        End If
        Return ConvJan
    End Function

    ''' <summary>
    ''' Copies the selected Goods into the detail controls and locks them for viewing. Stored values
    ''' are mapped to display form: sentinel zeros and negatives become '-', and condition, shipping
    ''' and payment codes become list positions or labelled text. The save handler parses these
    ''' labels back.
    ''' </summary>
    Private Sub ResultDisp()
        SelectedGoods = CType(lstResult.SelectedItem, Goods)
        With SelectedGoods

            txtResultID.Text = .GoodsID
            txtResultISBN.Text = .ProductId
            txtResultSKU.Text = .SKU

            txtQuantity.Text = .Quantity
            txtExhibitID.Text = .ExhibitId

            ' NotPriceChange False shows the first entry, which btnExhibit_Click maps back through
            ' SelectedIndex 0.
            cmbResultChgPrice.Text = IIf(.NotPriceChange = False, "１．する", "２．しない")
            txtHighPrice.Text = IIf(.HighPrice > 0, .HighPrice, "-")
            txtLowPrice.Text = IIf(.LowPrice > 0, .LowPrice, "-")
            ' Condition codes 1–8 map to list positions 0–7, and codes 10 and 11 map to 8 and 9.
            ' Code 9 and any other value fall back to position 3, the same as code 4.
            Select Case .Condition
                Case 1   '                "1 ユーズド商品 - ほぼ新品 ",
                    cmbCondition.SelectedIndex = 0
                Case 2   '                "2 ユーズド商品 - 非常に良い ",
                    cmbCondition.SelectedIndex = 1
                Case 3   '                "3 ユーズド商品 - 良い ",
                    cmbCondition.SelectedIndex = 2
                Case 4   '            "4 ユーズド商品 - 可 ",
                    cmbCondition.SelectedIndex = 3
                Case 5   '        "5 コレクター商品 - ほぼ新品 ",
                    cmbCondition.SelectedIndex = 4
                Case 6   '                "6 コレクター商品 - 非常に良い ",
                    cmbCondition.SelectedIndex = 5
                Case 7   '            "7 コレクター商品 - 良い ",
                    cmbCondition.SelectedIndex = 6
                Case 8   '            "8 コレクター商品 - 可 ",
                    cmbCondition.SelectedIndex = 7
                Case 10   '            "10 再生品",
                    cmbCondition.SelectedIndex = 8
                Case 11   '            "11 新品 ",
                    cmbCondition.SelectedIndex = 9
                Case Else   'これ以外      "4 ユーズド商品 - 可 ",
                    cmbCondition.SelectedIndex = 3
            End Select
            txtIDType.Text = .ProductIdType
            txtPrice.Text = .CurrentPrice
            ' Shipping codes 11–14 are shown with their labels. Any other value is shown as 11 and
            ' also written back to the Goods object, so a later save stores 11.
            Select Case .OverSeaShip
                Case 11
                    cmbOverSeaDeliv.Text = "１１" & "　" & "国内発送のみ配送可"
                Case 12
                    cmbOverSeaDeliv.Text = "１２" & "　" & "アジア全域に配送可"

                Case 13
                    cmbOverSeaDeliv.Text = "１３" & "　" & "アジア、北米、ヨーロッパ全域に配送可"

                Case 14
                    cmbOverSeaDeliv.Text = "１４" & "　" & "海外全域に配送可"
                Case Else
                    cmbOverSeaDeliv.Text = "１１" & "　" & "国内発送のみ配送可"
                    .OverSeaShip = 11

            End Select
            txtResultTitle.Text = .Title
            txtResultComment.Text = .Comment
            txtBuyPrice.Text = .PurchasePrice
            txtExhibitPrice.Text = .ExhibitPrice
            ' Rankings of 0 or -1 are shown as '-'.
            txtExhibitRanking.Text = IIf(.ExhibitRanking = 0 Or .ExhibitRanking = -1, "-", .ExhibitRanking)
            txtCurrengRanking.Text = IIf(.CurrentRanking = 0 Or .CurrentRanking = -1, "-", .CurrentRanking)
            txtExhibitDay.Text = .ExhibitDate
            ' Both the OLE Automation zero date and Date.MinValue mean no price update, and either
            ' one shows '-'.
            txtPriceUpdate.Text = IIf(.PriceUpDate = #12/30/1899# Or .PriceUpDate = Date.MinValue, "-", .PriceUpDate)
            ' The shipping method is derived from whether Media contains FBA. btnExhibit_Click
            ' compares this combo with Media to detect a conversion.
            cmbFBA.Text = IIf(.Media.Contains("FBA"), "FBA", "自己発送")
            txtCategory.Text = .getYobi("Category")
            txtFNSKU.Text = .getYobi("FNSKU")
            txtShippingPrice.Text = .getYobi("ShippingPrice")
            ' Clearing the selection first leaves the combo empty when the stored ship group is
            ' not in its list.
            cmbShipGroup.SelectedIndex = -1
            cmbShipGroup.SelectedItem = .getYobi("ShipGroup")
            ' The payment-exclusion code adds 1 for isNotCvs and 2 for isNotCod, so both set gives
            ' 3 followed by both labels. btnExhibit_Click decodes the same number from the text
            ' before the full-width space.
            Dim vIsCvs As Integer = 0
            Dim vIsCvsCod As String = ""
            If .getYobi("isNotCvs") = "1" Then
                vIsCvsCod = "コンビニ決済対象外"
                vIsCvs = 1
            Else
                vIsCvsCod = ""
            End If
            If .getYobi("isNotCod") = "1" Then
                If vIsCvsCod <> "" Then vIsCvsCod &= ",　"
                vIsCvsCod &= "代引き決済対象外"
                vIsCvs += 2
            End If
            If vIsCvsCod = "" Then
                cmbCvsCod.Text = "0　なし"
            Else
                cmbCvsCod.Text = vIsCvs & "　" & vIsCvsCod
            End If
            'せど楽追加リストビュー
            txtPurchaseDay.Text = IIf(.PurchaseDay <= CDate("#1/1/2001#"), "-", .PurchaseDay.ToShortDateString)
            ' A sales price of 0 shows '-'. btnExhibit_Click then leaves SalesPrice unchanged
            ' because '-' is not numeric; the '-' purchase day is skipped the same way by IsDate.
            txtSalesPrice.Text = IIf(.SalesPrice = 0, "-", .SalesPrice)
            ' Loads the customer record for the goods' CustomerID into SelectedCustomer.
            SelectedCustomer = DataBase.dbCustomer.getCustomer(SelectedGoods.CustomerID)
        End With
        'ロック
        txtResultID.ReadOnly = True
        txtResultComment.ReadOnly = True
        txtResultISBN.ReadOnly = True
        txtResultSKU.ReadOnly = True
        txtPrice.ReadOnly = True
        cmbResultChgPrice.Enabled = False
        txtResultTitle.ReadOnly = True
        cmbCondition.Enabled = False
        txtResultComment.ReadOnly = True
        txtBuyPrice.ReadOnly = True
        cmbOverSeaDeliv.Enabled = False
        txtIDType.ReadOnly = True
        txtExhibitPrice.ReadOnly = True
        txtExhibitRanking.ReadOnly = True
        txtCurrengRanking.ReadOnly = True
        txtExhibitDay.ReadOnly = True
        txtPriceUpdate.ReadOnly = True
        txtExhibitID.ReadOnly = True
        txtQuantity.ReadOnly = True
        txtHighPrice.ReadOnly = True
        txtLowPrice.ReadOnly = True
        cmbFBA.Enabled = False
        txtCategory.ReadOnly = True
        txtFNSKU.ReadOnly = True
        txtShippingPrice.ReadOnly = True
        cmbCvsCod.Enabled = False
        cmbShipGroup.Enabled = False

        txtPurchaseDay.ReadOnly = True
        txtSalesPrice.ReadOnly = True
        ' False matches the locked fields above, so the next Modify click unlocks them.
        isON = False


    End Sub

    ''' <summary>
    ''' Deletes the selected goods after confirmation. FBA goods are removed from the local table
    ''' only: their quantity is set to 0 so the marketplace upload below is skipped. Other goods
    ''' that still have stock are uploaded for removal first, and the local row is deleted only if
    ''' that upload does not throw.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        If SelectedGoods Is Nothing Then Exit Sub
        Dim Goods As List(Of Goods) = New List(Of Goods)
        Try
            If SelectedGoods.Media.Contains("FBA") Then
                Dim Msg As String = "　FBA商品の場合、Amazonから削除できませんので、「せど楽」からのみの削除となります。「せど楽」のみから削除すると、アマゾンと整合性が合わなくなる場合がありますので、通常は、削除でなく、数量を「０」に修正することで対処してください。" & vbCrLf & _
                    "　以上の点を了承の上、削除する場合は、「OK」を、削除しない場合は「キャンセル」をクリックしてください。"
                If MsgBoxResult.Ok <> MsgBox(Msg, MsgBoxStyle.OkCancel, "FBA削除確認") Then Exit Sub
                SelectedGoods.Quantity = 0
            Else
                If MsgBoxResult.Ok <> MsgBox("削除するとアマゾンからも削除されるので元に戻せません。;本当に削除しても良いですか？".Replace(";", vbCrLf), MsgBoxStyle.OkCancel, "自己出品削除確認") Then
                    Exit Sub
                End If
            End If

            Cursor = Cursors.WaitCursor
            Goods.Add(SelectedGoods)
            Try
                ' Only goods with stock are sent to the marketplace, so self-shipped goods already
                ' at quantity 0 are removed locally only.
                If SelectedGoods.Quantity > 0 Then
                    Upload(Me, Goods, "UploadTemp.txt", True, False)
                    ' Each upload is followed by FileBackup of the same temporary upload file, as
                    ' in btnExhibit_Click.
                    FileBackup("UploadTemp.txt", "", False, "UploadTemp_Log")
                    MainFrm.RecieveMessage("アマゾンから商品を削除しました。")
                End If
                ' The local delete runs only after the upload step has returned.
                Symeren.DataBase.dbGoods.Delete(SelectedGoods)
                MainFrm.RecieveMessage("せど楽のデータベースから商品を削除しました。")
                Call MessageBox.Show("削除完了しました。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Information)
                lstResult.Items.Clear()
                Call ClearScreen()

                Me.txtISBN.Text = ""
                Me.txtSKU.Text = ""
                Me.txtID.Text = ""
                Me.txtTitle.Text = ""
            Catch ex As ApplicationException
                ' An ApplicationException from Upload is treated as a marketplace error. The
                ' message says the local delete was cancelled, which holds because Delete is
                ' reached only after Upload returns.
                Call MessageBox.Show("アマゾンでエラーが発生しました。しばらく時間を置いてから再度「商品削除」ボタンを押してください。" & vbCrLf & _
                                     "せど楽の削除もキャンセルされました。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Catch ex As Exception
                ' Other exceptions are passed to the outer handler, which shows and logs them.
                Throw ex
            End Try


        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Applies the edited detail fields. It first classifies the edit as one of three kinds: a
    ''' conversion between FBA and self-shipping (Henkan or HenkanFBA), a local-only FBA quantity
    ''' change, or a change that must be uploaded. QuantityChenge marks that last case and is set by
    ''' any uploaded field, not only quantity. The form is then copied into SelectedGoods, an upload
    ''' runs when needed, and local rows are updated, inserted or deleted to match. An
    ''' ApplicationException from the upload ends the handler before any local write.
    ''' </summary>
    Private Sub btnExhibit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExhibit.Click

        Dim Goods As List(Of Goods) = New List(Of Goods)
        Dim Henkan As Boolean = False 'FBA =>自己変換かどうか
        Dim HenkanFBA As Boolean = False '自己 =>fba変換かどうか
        Dim QuantityChenge As Boolean = False '数量修正の場合True
        Dim Quantity As Integer
        Try

            If lstResult.SelectedIndex = -1 Then
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor
            ' And binds tighter than Or. The condition is true when Media says FBA but the combo
            ' says self-shipping, or the reverse.
            If SelectedGoods.Media.Contains("FBA") And cmbFBA.Text = "自己発送" Or _
               Not SelectedGoods.Media.Contains("FBA") And cmbFBA.Text = "FBA" Then
                'FBA変換の場合
                If CInt(txtQuantity.Text.Trim) <> SelectedGoods.Quantity AndAlso SelectedGoods.Quantity <> 0 Then
                    ' A conversion is refused when the quantity box differs from the stored
                    ' quantity, unless the stored quantity is 0.
                    MsgBox("FBA/自己発送の変換と、数量の変更は、同時にする事は出来ません。", MsgBoxStyle.Critical, "確認メッセージ")
                    Exit Sub
                End If
                If cmbFBA.Text = "自己発送" Then
                    'FBA => 自己発送に変換
                    '自己発送に、すでにFBAのSKUが存在する場合は変換出来ない
                    Henkan = True
                    HenkanFBA = False
                    ' Any row with the same SKU that is self-shipped and in stock blocks the
                    ' conversion to self-shipping.
                    Dim DataBaseGoods As List(Of Goods) = DataBase.dbGoods.getGoodsListBySKU(Me.SelectedGoods.SKU)
                    For Each ChackGoods As Symeren.Goods In DataBaseGoods
                        If ChackGoods.isFBA = False AndAlso ChackGoods.Quantity > 0 Then
                            MsgBox("変換先に同一SKUが存在しますので、変換できません。", MsgBoxStyle.Critical, "確認メッセージ")
                            Exit Sub
                        End If
                    Next
                Else
                    '自己発送 => FBAに変換
                    '海外発送は変換できない
                    If CInt(cmbOverSeaDeliv.Text.Split("　")(0)) <> SelectedGoods.OverSeaShip Then
                        ' Conversion to FBA is refused when the overseas shipping code was changed
                        ' in the same edit.
                        MsgBox("FBA商品を海外発送にする事は出来ません。", MsgBoxStyle.Critical, "確認メッセージ")
                        Exit Sub
                    End If
                    Henkan = False
                    HenkanFBA = True
                End If
            Else
                'FBA変換では無い場合
                If SelectedGoods.Media.Contains("FBA") AndAlso CInt(txtQuantity.Text.Trim) <> SelectedGoods.Quantity AndAlso CInt(txtQuantity.Text.Trim) = 0 AndAlso _
                    (txtResultComment.Text.Trim <> SelectedGoods.Comment Or Not CInt(cmbOverSeaDeliv.Text.Split("　")(0)) = SelectedGoods.OverSeaShip) Then
                    'FBA商品の場合、数量を０にすることと、コメントの修正は同時に行うことはできません。例外として数量０で、コメントは変更しない時も可（コメントはアマゾン上書き時に必須のため）
                    '海外発送は指定できない
                    MsgBox("FBA商品の場合、数量を０にすることと、コメントの修正は同時に行うことはできません。FBA商品を海外発送にする事は出来ません。", MsgBoxStyle.Critical, "確認メッセージ")
                    ' For FBA goods, setting the quantity to 0 together with a comment or
                    ' overseas-code change is refused.
                    Exit Sub
                End If
                ' An FBA quantity change only updates the local row. QuantityChenge stays False,
                ' so nothing is uploaded.
                If SelectedGoods.Media.Contains("FBA") AndAlso CInt(txtQuantity.Text.Trim) <> SelectedGoods.Quantity Then
                    'FBA商品の場合、数量の修正はせど楽のみのため注意を促す
                    If MsgBoxResult.Cancel = MsgBox("FBA商品の数量の変更は、「せど楽」のみ反映され、Amazonには反映されません。" & vbCrLf & _
                               "「せど楽」の数量を修正する場合に使います。" & vbCrLf & _
                               "よろしければ「OK」を、キャンセルする場合は「キャンセル」をクリックしてください。", MsgBoxStyle.OkCancel, "確認メッセージ") Then
                        Exit Sub
                    Else
                        QuantityChenge = False
                    End If
                ElseIf Not CInt(txtIDType.Text.Trim) = SelectedGoods.ProductIdType Or _
                    CInt(txtPrice.Text.Trim) <> SelectedGoods.CurrentPrice Or _
                   Not CInt(txtQuantity.Text.Trim) = SelectedGoods.Quantity Or _
                   txtResultComment.Text.Trim <> SelectedGoods.Comment Or _
                   cmbShipGroup.Text.Trim <> SelectedGoods.ShipGroup Or _
                   (IsNumeric(cmbOverSeaDeliv.Text.Split("　")(0)) AndAlso Not CInt(cmbOverSeaDeliv.Text.Split("　")(0)) = SelectedGoods.OverSeaShip) Or _
                   (IsNumeric(cmbCvsCod.Text.Split("　")(0)) AndAlso cmbCvsCod.Text.Split("　")(0) <> IIf(SelectedGoods.getYobi("isNotCvs") = "" OrElse SelectedGoods.getYobi("isNotCvs") = "0", 0, 1) + If(SelectedGoods.getYobi("isNotCod") = "" OrElse SelectedGoods.getYobi("isNotCod") = "0", 0, 2)) Then
                    'せど楽、amazon その他コード変更可
                    QuantityChenge = True
                Else
                    ' No uploaded field differs, so only the local row is written below. The
                    ' fields compared above are ID type, price, quantity, comment, ship group,
                    ' overseas code, and the payment-exclusion code rebuilt the same way as in
                    ' ResultDisp.
                    QuantityChenge = False
                End If
            End If


            ' The form values are copied into SelectedGoods before any upload. CInt throws on a
            ' non-numeric price or ID type, and the outer handler then shows and logs the error.
            SelectedGoods.ProductIdType = CInt(txtIDType.Text.Trim)
            SelectedGoods.CurrentPrice = CInt(txtPrice.Text.Trim)
            SelectedGoods.Comment = txtResultComment.Text.Trim
            ' CR LF pairs and tabs are stripped from the comment before it is saved or uploaded.
            SelectedGoods.Comment = SelectedGoods.Comment.Replace(vbCrLf, "").Replace(vbTab, "")
            If IsNumeric(cmbOverSeaDeliv.Text.Split("　")(0)) Then SelectedGoods.OverSeaShip = CInt(cmbOverSeaDeliv.Text.Split("　")(0))
            SelectedGoods.ExhibitPrice = CInt(txtExhibitPrice.Text.Trim)
            ' SelectedIndex 0 is the first entry, meaning prices may be changed.
            SelectedGoods.NotPriceChange = IIf(cmbResultChgPrice.SelectedIndex = 0, False, True)
            If IsDate(txtPurchaseDay.Text.Trim) Then SelectedGoods.PurchaseDay = CDate(txtPurchaseDay.Text.Trim)
            '数量変更の場合
            Dim isDeltaQuantity As Boolean = False
            If IsNumeric(txtQuantity.Text.Trim) Then
                ' Quantity keeps the old value for the zero-to-stock check after the upload.
                ' isQuantityChange records on the Goods object whether the quantity differs.
                Quantity = SelectedGoods.Quantity
                If SelectedGoods.Quantity <> txtQuantity.Text.Trim Then
                    'count->amazonへ
                    isDeltaQuantity = True
                    SelectedGoods.isQuantityChange = True
                Else
                    'count->amazonへ
                    SelectedGoods.isQuantityChange = False
                End If
                SelectedGoods.Quantity = CInt(txtQuantity.Text.Trim)
            End If
            If IsNumeric(txtHighPrice.Text.Trim) Then
                SelectedGoods.HighPrice = CInt(txtHighPrice.Text.Trim)
            ElseIf txtHighPrice.Text.Trim = "" Then
                SelectedGoods.HighPrice = 0
            End If
            If IsNumeric(txtLowPrice.Text.Trim) Then
                SelectedGoods.LowPrice = CInt(txtLowPrice.Text.Trim)
            ElseIf txtLowPrice.Text.Trim = "" Then
                SelectedGoods.LowPrice = 0
            End If
            If IsNumeric(txtSalesPrice.Text.Trim) Then
                SelectedGoods.SalesPrice = CInt(Me.txtSalesPrice.Text.Trim)
            End If
            If IsNumeric(txtBuyPrice.Text.Trim) Then
                SelectedGoods.PurchasePrice = CInt(txtBuyPrice.Text.Trim)
            End If
            ' The shipping price is kept in Yobi, and a blank box removes the key.
            If IsNumeric(txtShippingPrice.Text.Trim) Then
                SelectedGoods.addYobi("ShippingPrice", txtShippingPrice.Text.Trim)
            ElseIf txtShippingPrice.Text.Trim = "" Then
                SelectedGoods.delYobi("ShippingPrice")
            End If
            ' Decodes the payment-exclusion code: 2 or 3 sets isNotCod, and 1 or 3 sets isNotCvs.
            ' Example: 3 gives both '1'; 2 gives isNotCod '1' and isNotCvs '0'.
            If IsNumeric(cmbCvsCod.Text.Split("　")(0)) Then
                If cmbCvsCod.Text.Split("　")(0) >= 2 Then
                    SelectedGoods.addYobi("isNotCod", "1")
                Else
                    SelectedGoods.addYobi("isNotCod", "0")
                End If
                If cmbCvsCod.Text.Split("　")(0) Mod 2 = 1 Then
                    SelectedGoods.addYobi("isNotCvs", "1")
                Else
                    SelectedGoods.addYobi("isNotCvs", "0")
                End If
            End If
            ' The ship group is saved only for self-shipped goods when a group is chosen.
            If cmbFBA.Text = "自己発送" AndAlso cmbShipGroup.Text <> "" Then
                SelectedGoods.addYobi("ShipGroup", cmbShipGroup.Text)
                SelectedGoods.ShipGroup = cmbShipGroup.Text
            End If

            Goods.Add(SelectedGoods)
            ' Conversion path. The upload gets HenkanFBA to tell it the target method, and the
            ' local rows are rewritten only after the upload returns.
            If HenkanFBA = True Or Henkan = True Then
                Try
                    Upload(Me, Goods, "UploadTemp.txt", False, HenkanFBA)
                    FileBackup("UploadTemp.txt", "", False, "UploadTemp_Log")
                    RaiseEvent Message("アマゾンに変換アップロードしました。")
                    ' When converted to FBA, a new row is inserted as FBA with quantity 0. The old
                    ' row is deleted only when it has no sales price; otherwise it is kept
                    ' alongside the new one.
                    If HenkanFBA = True Then
                        SelectedGoods.Media = "FBA"
                        SelectedGoods.Quantity = 0

                        If SelectedGoods.SalesPrice > 0 Then
                            InsertData_NoHanbai()
                        Else
                            InsertData_NoHanbai()
                            Symeren_Henkan_Delete(SelectedGoods.GoodsID)
                        End If
                    Else
                        ' When converted to self-shipping, a new row with empty Media is inserted
                        ' and the old row's quantity is set to 0.
                        SelectedGoods.Media = ""
                        InsertData_NoHanbai()
                        Symeren_Suryo0_Update(SelectedGoods.GoodsID)
                    End If
                Catch ex As ApplicationException
                    Call MessageBox.Show("アマゾンでエラーが発生しました。しばらく時間を置いてから再度「Amazon・せど楽に反映」ボタンを押してください。" & vbCrLf & _
                                         "せど楽への登録もキャンセルされました。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                Catch ex As Exception
                    Throw ex
                End Try
                RaiseEvent Message("せど楽で変換が完了しました。")
                MsgBox("Amazon・せど楽で変換が完了しました。")

                ' Clearing forces a new search, because the list still holds the row as it was
                ' before the conversion.
                lstResult.Items.Clear()
                Call ClearScreen()
            Else
                Try
                    Dim nFBA As Boolean
                    nFBA = SelectedGoods.Media.Contains("FBA")
                    If QuantityChenge Then
                        ' Reset before the upload, so its value afterwards chooses between the two
                        ' completion messages below.
                        isThrottled = False
                        Upload(Me, Goods, "UploadTemp.txt", False, nFBA)
                        FileBackup("UploadTemp.txt", "", False, "UploadTemp_Log")
                        RaiseEvent Message("アマゾンに修正アップロードしました。")
                    End If
                    ' When the old quantity was 0 or less and the quantity changed, goods with a
                    ' recorded sales price are saved as a new row and the old row is left in
                    ' place. In every other case the existing row is updated.
                    If isDeltaQuantity AndAlso Quantity <= 0 Then '数量が0だったものを数量があるとき
                        If SelectedGoods.SalesPrice > 0 Then
                            InsertData_NoHanbai()
                        Else
                            Symeren.DataBase.dbGoods.UpdateGoods(SelectedGoods)
                        End If
                    Else
                        Symeren.DataBase.dbGoods.UpdateGoods(SelectedGoods)
                    End If
                    RaiseEvent Message("せど楽で修正が完了しました。")
                    If QuantityChenge Then
                        If Not isThrottled Then
                            Dim nDangerous As String = ""
                            ' For FBA goods with DangerousFeed on, the message adds a note that
                            ' hazardous-material settings are reset by the upload and must be set
                            ' again in the seller console.
                            If cmbFBA.Text = "FBA" AndAlso Symeren.Parameters.DangerousFeed Then
                                nDangerous = vbCrLf & vbCrLf & "※この商品に危険物情報が設定されていた場合" & vbCrLf & _
                                                               "それらの情報は全て初期化されますので" & vbCrLf & _
                                                               "セラーセントラルで再度設定してください。"
                            End If
                            MsgBox("Amazon・せど楽で修正が完了しました。" & nDangerous)
                        Else
                            MsgBox("Amazon・せど楽で修正が完了しました。" & vbCrLf & vbCrLf & _
                                "短時間に連続修正したためアマゾンによる制限を受けました。" & vbCrLf & _
                                "10件以上、大量に連続変更する場合は、" & vbCrLf & _
                                "2分以上の間隔をあけるようにしてください。")
                        End If
                    Else
                        MsgBox("せど楽で修正が完了しました。")
                    End If
                    lstResult.Items.Clear()
                    Call ClearScreen()

                Catch ex As ApplicationException

                    Call MessageBox.Show("アマゾンでエラーが発生しました。しばらく時間を置いてから再度「Amazon・せど楽に反映」ボタンを押してください。" & vbCrLf & _
                                         "せど楽への登録もキャンセルされました。", "確認メッセージ", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Catch ex As Exception
                    Throw ex
                End Try
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Inserts SelectedGoods as a new goods row. Text values have single quotes doubled for the SQL
    ''' literals. ExhibitDate and PriceUpDate are set to now, ExhibitPrice takes CurrentPrice, and
    ''' both rankings start at 0. GoodsId is not in the column list.
    ''' </summary>
    Private Sub InsertData_NoHanbai()
        Dim strSql As String
        Dim Title As String
        Dim SKU As String
        Dim Comment As String
        If SelectedGoods.Title IsNot Nothing AndAlso Not SelectedGoods.Title = "" Then
            Title = Replace(SelectedGoods.Title, "'", "''", Compare:=CompareMethod.Text)
        Else
            Title = ""
        End If
        ' The escaped title is cut to 100 characters, or 99 where the cut would split a doubled quote.
        If Title.Length > 100 Then
            Title = Title.Substring(0, 100)
            ' Example: if the 100-character cut ends in three quotes, the odd count shows that a
            ' doubled pair was split, so the last quote is dropped to leave whole pairs.
            If (Title.Length - Title.TrimEnd("'"c).Length) Mod 2 = 1 Then Title = Title.Substring(0, 99)
        End If
        SKU = Replace(SelectedGoods.SKU, "'", "''", Compare:=CompareMethod.Text)
        If SelectedGoods.Comment IsNot Nothing AndAlso Not SelectedGoods.Comment = "" Then
            Comment = Replace(SelectedGoods.Comment, "'", "''", Compare:=CompareMethod.Text)
        Else
            Comment = ""
        End If
        Dim Yobi = ""
        ' When Yobi contains any of FNSKU, OrderGoodsID or SalesCount, it is rebuilt line by line
        ' without the lines whose key before the colon is one of those three. Otherwise it is
        ' copied whole.
        If SelectedGoods.Yobi.Contains("FNSKU") OrElse SelectedGoods.Yobi.Contains("OrderGoodsID") OrElse SelectedGoods.Yobi.Contains("SalesCount") Then
            If Not SelectedGoods.Yobi.Trim = "" Then
                For Each strLine In SelectedGoods.Yobi.Trim.Split(vbCrLf)
                    If Not strLine.Split(":"c)(0).Trim = "FNSKU" AndAlso _
                        Not strLine.Split(":"c)(0).Trim = "OrderGoodsID" AndAlso _
                        Not strLine.Split(":"c)(0).Trim = "SalesCount" Then
                        Yobi &= strLine & vbCrLf
                    End If
                Next
            End If
        Else
            Yobi = SelectedGoods.Yobi
        End If
        strSql = "Insert Into goods ([Title],[SKU],[ExhibitDate],[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
        strSql &= "[ExhibitRanking],[CurrentRanking],[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
        strSql &= "[Product-id-type],[NotPriceChange],[PriceUpDate],[LowPrice],[HighPrice],[Yobi],[Quantity],[Media],[ExhibitId])"
        ' The Values list follows the column order above, and the quoted positions hold the
        ' escaped strings and the two Now timestamps.
        strSql &= " Values ('" & Title & "','" & SKU & "','" & Now.ToString & "',"
        strSql &= SelectedGoods.PurchasePrice & "," & SelectedGoods.CurrentPrice & "," & SelectedGoods.CurrentPrice & ","
        strSql &= "0,0," & SelectedGoods.Condition & ",'"
        strSql &= Comment & "','" & ConvertComma(SelectedGoods.ProductId) & "'," & SelectedGoods.OverSeaShip & ","
        strSql &= SelectedGoods.ProductIdType & "," & SelectedGoods.NotPriceChange & ",'" & Now.ToString & "',"
        strSql &= SelectedGoods.LowPrice & "," & SelectedGoods.HighPrice & ",'" & ConvertComma(Yobi) & "'," & SelectedGoods.Quantity & ",'" & ConvertComma(SelectedGoods.Media) & "','"
        strSql &= ConvertComma(SelectedGoods.ExhibitId) & "')"
        WriteDB(strSql)
    End Sub

    ''' <summary>
    ''' Sets the stored quantity of one row to 0. It is used for the old row after an FBA-to-self
    ''' conversion.
    ''' </summary>
    Public Sub Symeren_Suryo0_Update(ByVal GoodsID As Integer)
        WriteDB("Update goods Set [Quantity] = 0" & " Where [GoodsId] = " & GoodsID)
    End Sub

    ''' <summary>
    ''' Deletes one row by id. It is used for the old row after a conversion to FBA when that row
    ''' has no sales price.
    ''' </summary>
    Public Sub Symeren_Henkan_Delete(ByVal GoodsID As Integer)
        WriteDB("Delete * From goods Where GoodsId = " & GoodsID)
    End Sub

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal. For example,
    ''' it's becomes it''s.
    ''' </summary>
    Private Function ConvertComma(ByVal input As String) As String

        Return Replace(input, "'", "''", Compare:=CompareMethod.Text)
    End Function

    ''' <summary>
    ''' Empties the detail fields, locks them again, reapplies the search-box state for the current
    ''' radio option, and reloads the ship group list.
    ''' </summary>
    Private Sub ClearScreen()
        txtResultID.Text = ""
        txtResultISBN.Text = ""
        txtResultSKU.Text = ""
        txtPrice.Text = ""
        cmbResultChgPrice.Text = ""
        txtResultTitle.Text = ""
        txtBuyPrice.Text = ""
        cmbOverSeaDeliv.Text = ""
        txtResultComment.Text = ""
        txtExhibitPrice.Text = ""
        txtExhibitDay.Text = ""
        txtExhibitRanking.Text = ""
        txtCurrengRanking.Text = ""
        cmbCondition.Text = ""
        txtPriceUpdate.Text = ""
        txtExhibitID.Text = ""
        txtHighPrice.Text = ""
        txtLowPrice.Text = ""
        txtQuantity.Text = ""
        txtIDType.Text = ""
        cmbFBA.Text = ""
        txtCategory.Text = ""
        txtFNSKU.Text = ""
        txtShippingPrice.Text = ""
        cmbCvsCod.Text = ""
        txtPurchaseDay.Text = ""
        txtSalesPrice.Text = ""
        'ロックする
        isON = True
        btnModfy_Click(Nothing, Nothing)
        rdoButton_CheckedChanged(Nothing, Nothing)
        ' Parameters.ShipGroup is a tab-separated list. Empty entries are skipped, and the combo
        ' is enabled only when at least one group exists.
        Dim shipGroup As String = Parameters.ShipGroup
        cmbShipGroup.Items.Clear()
        Dim hasShipGroup As Boolean
        For Each strLine In shipGroup.Split(vbTab)
            If Not strLine = "" Then
                cmbShipGroup.Items.Add(strLine)
                hasShipGroup = True
            End If
        Next
        If hasShipGroup Then cmbShipGroup.Enabled = True
    End Sub

    Private Sub txtJAN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtJAN.KeyDown
        '読み取りタグを使って読み込ませた後Enterを押す
        If e.KeyCode = Keys.Enter Then
            Call btnSearch_Click(sender, e)
        End If
    End Sub
    Private Sub txtISBN_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtISBN.KeyDown
        '読み取りタグを使って読み込ませた後Enterを押す
        If e.KeyCode = Keys.Enter Then
            Call btnSearch_Click(sender, e)
        End If
    End Sub

    Private Sub txtSKU_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSKU.KeyDown
        '読み取りタグを使って読み込ませた後Enterを押す

        If e.KeyCode = Keys.Enter Then
            Call btnSearch_Click(sender, e)
        End If
    End Sub

    Private Sub txtTitle_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTitle.KeyDown
        '読み取りタグを使って読み込ませた後Enterを押す
        If e.KeyCode = Keys.Enter Then
            Call btnSearch_Click(sender, e)
        End If
    End Sub

    Private Sub txtId_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtID.KeyDown
        '読み取りタグを使って読み込ませた後Enterを押す
        If e.KeyCode = Keys.Enter Then
            ' Enter searches only when the text is numeric. Otherwise a warning is shown and the
            ' box is cleared.
            If IsNumeric(txtID.Text.Trim) Then
                Call btnSearch_Click(sender, e)
            Else
                MsgBox("数字以外は入力できません。", , "せど楽")
                txtID.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enables only the text box for the chosen key and clears the others, which in practice keeps
    ''' btnSearch_Click to a single clause. The final branch is title mode, and it keeps the title
    ''' text. ClearScreen also calls this with Nothing arguments to reapply the state.
    ''' </summary>
    Private Sub rdoButton_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoTitle.CheckedChanged, rdoSKU.CheckedChanged, rdoISBN.CheckedChanged, rdoID.CheckedChanged
        If rdoISBN.Checked = True Then
            txtJAN.Text = ""
            txtSKU.Text = ""
            txtID.Text = ""
            txtTitle.Text = ""
            txtJAN.Enabled = False
            txtISBN.Enabled = True
            txtSKU.Enabled = False
            txtID.Enabled = False
            txtTitle.Enabled = False
        ElseIf rdoSKU.Checked = True Then
            txtJAN.Text = ""
            txtISBN.Text = ""
            txtID.Text = ""
            txtTitle.Text = ""
            txtJAN.Enabled = False
            txtISBN.Enabled = False
            txtSKU.Enabled = True
            txtID.Enabled = False
            txtTitle.Enabled = False
        ElseIf rdoID.Checked = True Then
            txtJAN.Text = ""
            txtISBN.Text = ""
            txtSKU.Text = ""
            txtTitle.Text = ""
            txtJAN.Enabled = False
            txtISBN.Enabled = False
            txtSKU.Enabled = False
            txtID.Enabled = True
            txtTitle.Enabled = False
        ElseIf rdoJAN.Checked = True Then
            txtISBN.Text = ""
            txtSKU.Text = ""
            txtID.Text = ""
            txtTitle.Text = ""
            txtJAN.Enabled = True
            txtISBN.Enabled = False
            txtSKU.Enabled = False
            txtID.Enabled = False
            txtTitle.Enabled = False
        Else
            txtJAN.Text = ""
            txtISBN.Text = ""
            txtSKU.Text = ""
            txtID.Text = ""
            txtJAN.Enabled = False
            txtISBN.Enabled = False
            txtSKU.Enabled = False
            txtID.Enabled = False
            txtTitle.Enabled = True
        End If

    End Sub

    Private Sub lstResult_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstResult.SelectedIndexChanged
        Call ResultDisp()
    End Sub


    ''' <summary>
    ''' Opens the offer page for the product id shown, or the marketplace home page when none is
    ''' shown. The address is passed to Process.Start.
    ''' </summary>
    Private Sub btnAmazon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAmazon.Click
        Try
            Dim BrowserPath As String
            If Me.txtResultISBN.Text <> "" Then
                BrowserPath = "https://www.amazon.co.jp/dp/" & Me.txtResultISBN.Text _
                & "/ref=olp-opf-redir?aod=1&ie=UTF8&condition=used"
            Else
                BrowserPath = "https://www.amazon.co.jp"
            End If
            System.Diagnostics.Process.Start(BrowserPath)
        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Toggles the detail fields between editable and locked, flipping isON at the end. Unlocking
    ''' opens price, comment, quantity, limits and related fields and enables btnExhibit. Condition
    ''' stays locked, and for FBA goods the overseas code also stays locked. With no goods selected
    ''' the method returns at once, so isON keeps its value.
    ''' </summary>
    Private Sub btnModfy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnModify.Click
        If SelectedGoods Is Nothing Then Exit Sub
        If isON = False Then
            'ロックを解除する
            txtPrice.Enabled = True
            txtPrice.ReadOnly = False
            cmbResultChgPrice.Enabled = True
            cmbCondition.Enabled = False
            txtResultComment.Enabled = True
            txtResultComment.ReadOnly = False
            txtBuyPrice.Enabled = True
            txtBuyPrice.ReadOnly = False
            cmbOverSeaDeliv.Enabled = True
            txtIDType.Enabled = True
            txtIDType.ReadOnly = False
            txtExhibitPrice.Enabled = True
            txtExhibitPrice.ReadOnly = False
            txtSalesPrice.Enabled = True
            ' The sales price box is enabled but stays read-only even when unlocked.
            txtSalesPrice.ReadOnly = True
            btnExhibit.Enabled = True

            txtQuantity.ReadOnly = False
            txtHighPrice.ReadOnly = False
            txtLowPrice.ReadOnly = False
            txtShippingPrice.ReadOnly = False
            cmbFBA.Enabled = True
            cmbCvsCod.Enabled = True
            cmbShipGroup.Enabled = True
            If SelectedGoods.Media.Contains("FBA") Then
                cmbOverSeaDeliv.Enabled = False
            End If


        Else
            'ロックする
            txtResultID.ReadOnly = True
            txtResultComment.ReadOnly = True
            txtResultISBN.ReadOnly = True
            txtResultSKU.ReadOnly = True
            txtPrice.ReadOnly = True
            cmbResultChgPrice.Enabled = False
            txtResultTitle.ReadOnly = True
            cmbCondition.Enabled = False
            txtResultComment.ReadOnly = True
            txtBuyPrice.ReadOnly = True
            cmbOverSeaDeliv.Enabled = False
            txtIDType.ReadOnly = True
            txtExhibitPrice.ReadOnly = True
            txtExhibitRanking.ReadOnly = True
            txtCurrengRanking.ReadOnly = True
            txtExhibitDay.ReadOnly = True
            txtPriceUpdate.ReadOnly = True
            txtExhibitID.ReadOnly = True
            txtPurchaseDay.ReadOnly = True
            txtSalesPrice.ReadOnly = True
            btnExhibit.Enabled = False

            txtQuantity.ReadOnly = True
            txtHighPrice.ReadOnly = True
            txtLowPrice.ReadOnly = True
            txtShippingPrice.ReadOnly = True
            cmbFBA.Enabled = False
            cmbCvsCod.Enabled = False
            cmbShipGroup.Enabled = False

        End If
        isON = Not isON
    End Sub

    Private Sub btnCansel_Click(sender As Object, e As EventArgs) Handles btnCansel.Click
        ' Clears the results and the detail fields, then empties the search boxes so the next
        ' search starts from scratch.
        lstResult.Items.Clear()
        Call ClearScreen()

        Me.txtISBN.Text = ""
        Me.txtSKU.Text = ""
        Me.txtID.Text = ""
        Me.txtTitle.Text = ""
    End Sub

    ''' <summary>
    ''' Toggles the history box: it is hidden when already shown or when no SKU is displayed, and
    ''' otherwise it is shown over the detail area and filled from the price-change logs. Each
    ''' *PriceChange.txt under PriceChange_Log is read as Shift-JIS. Every line containing the SKU
    ''' adds an entry built from the file name's first 10 characters, the 8 characters starting at
    ''' index 11, and the line's second tab-separated field as the price.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles btnPriceHistory.Click
        If txtPriceHistory.Visible OrElse txtResultSKU.Text.Trim = "" Then
            txtPriceHistory.Visible = False
        Else
            txtPriceHistory.Visible = True
            txtPriceHistory.Location = New Point(231, 48)
            txtPriceHistory.Size = New Size(507, 435)
            txtPriceHistory.BringToFront()
            txtPriceHistory.BringToFront()
            txtPriceHistory.BringToFront()

            Dim SKU As String
            Dim Log As String
            Try
                SKU = txtResultSKU.Text.Trim
                ' Sets the current directory to the program folder, so a relative SymerenFolder
                ' resolves there.
                Directory.SetCurrentDirectory(My.Application.Info.DirectoryPath.ToString())
                ' The search covers all subfolders, and lines match on substring, so a SKU
                ' contained in a longer SKU also matches.
                Dim strFiles As String() = System.IO.Directory.GetFiles(UtilSymeren.SymerenFolder & "\PriceChange_Log", "*PriceChange.txt", SearchOption.AllDirectories)
                For Each strFile In strFiles
                    For Each strLine In My.Computer.FileSystem.ReadAllText(strFile, System.Text.Encoding.GetEncoding("shift-jis")).Split({vbCrLf, vbLf}, StringSplitOptions.None)
                        If strLine.Contains(SKU) Then
                            Dim Year As String = Path.GetFileName(strFile)
                            ' A matching line without a tab, or a file name shorter than 19
                            ' characters, throws and ends the scan. The catch only logs, so the
                            ' box then keeps its previous text.
                            Log &= Year.Substring(0, 10) & " " & Year.Substring(11, 8) & "　:　価格最適化結果　:　　価格:" & strLine.Split(vbTab)(1) & vbCrLf
                        End If
                    Next
                Next
                txtPriceHistory.Text = Log
            Catch ex As Exception
                ErrorLog(ex.ToString, False)
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Uses the same show/hide toggle as the price history, but lists up to 30 matching lines from
    ''' every LimitOverLog.txt below the data folder. The files are taken in reverse sorted path
    ''' order.
    ''' </summary>
    Private Sub btnProcRecHistory_Click(sender As Object, e As EventArgs) Handles btnProcRecHistory.Click
        If txtPriceHistory.Visible OrElse txtResultSKU.Text.Trim = "" Then
            txtPriceHistory.Visible = False
        Else
            txtPriceHistory.Visible = True
            txtPriceHistory.Location = New Point(231, 48)
            txtPriceHistory.Size = New Size(507, 435)
            txtPriceHistory.BringToFront()
            txtPriceHistory.BringToFront()
            txtPriceHistory.BringToFront()

            Dim SKU As String
            Dim Log As String
            Dim Count As Integer
            Try
                SKU = txtResultSKU.Text.Trim
                Directory.SetCurrentDirectory(My.Application.Info.DirectoryPath.ToString())
                Dim strFiles As String() = System.IO.Directory.GetFiles(UtilSymeren.SymerenFolder & "\", "LimitOverLog.txt", SearchOption.AllDirectories)
                Array.Sort(strFiles)
                Array.Reverse(strFiles)
                Count = 0
                For Each strFile In strFiles
                    ' Count caps the output at 30 entries across all files. Once the cap is
                    ' reached, the remaining files and lines are skipped.
                    If Count < 30 Then
                        For Each strLine In My.Computer.FileSystem.ReadAllText(strFile, System.Text.Encoding.GetEncoding("shift-jis")).Split({vbCrLf, vbLf}, StringSplitOptions.None)
                            If Count < 30 Then
                                If strLine.Contains(SKU) Then
                                    ' The name of the log's parent folder is used as the
                                    ' change-date label.
                                    Dim Year As String = Path.GetFileName(Path.GetDirectoryName(strFile))
                                    ' Semicolons separate fields and become line breaks, and the
                                    ' ':::::' sequence is turned into a literal semicolon
                                    ' afterwards. The order of the two Replace calls therefore
                                    ' matters.
                                    Log &= "変更日：" & Year & vbCrLf & vbCrLf & strLine.Replace(";", vbCrLf).Replace(":::::", ";") & vbCrLf & "==============================================================" & vbCrLf
                                    Count += 1
                                End If
                            End If
                        Next
                    End If
                Next
                txtPriceHistory.Text = Log
            Catch ex As Exception
                ErrorLog(ex.ToString, False)
            End Try
        End If
    End Sub
End Class
End Namespace
