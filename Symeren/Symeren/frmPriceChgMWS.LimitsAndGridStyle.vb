' Shows in-stock goods in a read-only price-change grid, clears the price-optimization exclusion
' flag for the filtered goods, appends per-item processing records to a daily log file, and checks
' a remote tab-separated list for this user's ID. ViewData builds the grid: it discards the old
' table, has createDataSetLimit rebuild the DataSet, table and DataGridTableStyle, then fills rows
' from the goods table. The filter text in strLimit is shared by ViewData and the clear-exclusion
' button, and the table name "PriceChangeTable" ties the data, the grid style and SetWidthStyle
' together. The font-size radio buttons save a size code of 1 or 2 in Parameters.DataGridFontSize
' and then reapply the font and column widths.
Imports System.Threading
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Management
Imports System.Text
Imports System.Math
Imports Symeren
Imports Newtonsoft.Json
Imports System.Web


Namespace Symeren
Partial Public Class frmPriceChgMWS
    Inherits System.Windows.Forms.Form


    Private Sub btnClearKaSaiJo_Click(sender As System.Object, e As System.EventArgs) Handles btnClearKaSaiJo.Click
        ' The four filter and exclusion buttons are disabled before the dialog opens. LimitBtnOn
        ' re-enables them whether the user confirms, cancels or is refused.
        LimitBtnOff()
        If MsgBoxResult.Ok = MsgBox("現在表示されている商品全てに対して、「価格最適化除外」が解除されます。よろしいですか？", MsgBoxStyle.OkCancel, "せど楽") Then
            ' An empty strLimit means no filter is set, so the update is refused and exclusion
            ' cannot be cleared across the whole goods table at once.
            If strLimit <> "" Then
                ' strLimit is appended straight after the SKU<>'' test with no separator, so it
                ' must bring its own leading space and connective.
                WriteDB("update goods set goods.NotPriceChange=0 WHERE goods.SKU<>'' " & strLimit)
                MsgBox("価格最適化除外を解除しました。", , "確認")
                ' Reloads the grid so the cleared flags show at once.
                ViewData()
            Else
                MsgBox("全ての商品には解除できません。絞り込んでから解除してください。", , "確認")
            End If
        End If
        LimitBtnOn()
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from scratch on each call rather than updating rows in place;
    ''' createDataSetLimit assigns a new dtSet and dtTbl, which the row loop below depends on.
    ''' </summary>
    Private Sub ViewData()
        If Not dtTbl Is Nothing Then
            If Not dtTbl.Columns Is Nothing Then setCtrl(Nothing, dtTbl.Columns)
            If Not dtTbl.Rows Is Nothing Then setCtrl(Nothing, dtTbl.Rows)
            dtTbl = Nothing
        End If
        If Not dtSet Is Nothing Then
            If Not dtSet.Tables Is Nothing Then setCtrl(Nothing, dtSet.Tables)
            dtSet.Clear()
        End If
        setCtrl(Nothing, DataGrid1.TableStyles)
        createDataSetLimit()

        Dim dtrow As DataRow
        Dim strQuery As String
        ' When the box is checked, only goods not excluded from price optimization are listed; in
        ' both cases only goods with quantity above zero appear.
        If chkkasaijo.Checked Then
            strQuery = "SELECT * FROM goods WHERE goods.Quantity>0 and goods.NotPriceChange=0" & strLimit
        Else
            strQuery = "SELECT * FROM goods WHERE goods.Quantity>0" & strLimit
        End If
        ' ReadDB can return Nothing; the loop is then skipped, the grid is not rebound and the
        ' count below shows 0.
        Dim DtSet1 As DataSet = ReadDB(strQuery, "goods")
        Dim itmCnt As Integer = 0
        If Not DtSet1 Is Nothing Then
            For Each srcRow As DataRow In DtSet1.Tables(0).Rows
                ' Source columns are renamed on the way in: CurrentRanking becomes ranking and
                ' PurchasePrice becomes SiirePrice. The "goods" object column is left empty here.
                dtrow = dtTbl.NewRow
                dtrow("title") = srcRow("Title")
                dtrow("Product-id") = srcRow("Product-id")
                dtrow("SKU") = srcRow("SKU")
                dtrow("ranking") = srcRow("CurrentRanking")
                dtrow("quantity") = srcRow("Quantity")
                dtrow("HighPrice") = srcRow("HighPrice")
                dtrow("LowPrice") = srcRow("LowPrice")
                dtrow("SiirePrice") = srcRow("PurchasePrice")    '通常この値はフィードによる更新価格が適用されるためエラーが無いが、エラー発生時の
                dtrow("beforePrice") = srcRow("CurrentPrice")    '価格をわかりやすく表示するため、現在の価格を最適化前の価格と見做して表示設定する
                dtrow("NotPriceChange") = srcRow("NotPriceChange")
                dtrow("Item-note") = srcRow("Item-note")
                dtTbl.Rows.Add(dtrow)
                ' Marks the new row as unchanged, so the freshly loaded table reports no pending
                ' edits.
                dtrow.AcceptChanges()
                '念のため
                itmCnt = itmCnt + 1
            Next
            ' The grid is bound to the whole DataSet; the table style created earlier picks its
            ' table by the name "PriceChangeTable".
            setCtrl(dtSet, DataGrid1)

        End If
        ' "#,0" groups thousands, so 1234 shows as "1,234"; a count of 0 shows as "0".
        setCtrl("総アイテム数：" & itmCnt.ToString("#,0") & "点", lblInfo)
    End Sub

    ''' <summary>
    ''' Disables the filter and exclusion buttons and turns them white. If setting a property
    ''' directly throws, the Catch repeats every change through setCtrl.
    ''' </summary>
    Private Sub LimitBtnOff()
        Try
            btnLimit.Enabled = False
            btnLimit.BackColor = Color.White
            btnNoLimit.Enabled = False
            btnNoLimit.BackColor = Color.White
            btnSetKaSaiJo.Enabled = False
            btnSetKaSaiJo.BackColor = Color.White
            btnClearKaSaiJo.Enabled = False
            btnClearKaSaiJo.BackColor = Color.White
        Catch ex As Exception
            setCtrl(btnLimit.Enabled, False)
            setCtrl(btnLimit.BackColor, Color.White)
            setCtrl(btnNoLimit.Enabled, False)
            setCtrl(btnNoLimit.BackColor, Color.White)
            setCtrl(btnSetKaSaiJo.Enabled, False)
            setCtrl(btnSetKaSaiJo.BackColor, Color.White)
            setCtrl(btnClearKaSaiJo.Enabled, False)
            setCtrl(btnClearKaSaiJo.BackColor, Color.White)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the enabled state and colors: yellow for the filter buttons, peach for the
    ''' exclusion buttons. There is no fallback path here.
    ''' </summary>
    Private Sub LimitBtnOn()
        btnLimit.Enabled = True
        btnLimit.BackColor = Color.LightYellow
        btnNoLimit.Enabled = True
        btnNoLimit.BackColor = Color.LightYellow
        btnSetKaSaiJo.Enabled = True
        btnSetKaSaiJo.BackColor = Color.PeachPuff
        btnClearKaSaiJo.Enabled = True
        btnClearKaSaiJo.BackColor = Color.PeachPuff
    End Sub

    ''' <summary>
    ''' Creates a new DataSet holding a single table, plus a matching DataGridTableStyle with one
    ''' column style per displayed column. Every column style is read-only, so the grid cannot edit
    ''' data.
    ''' </summary>
    Private Sub createDataSetLimit()

        ''// テーブルを生成する場合
        dtSet = New DataSet("PriceChange")
        ' This table name must match tblStyle.MappingName below and the lookup in SetWidthStyle;
        ' if they differ the style is not applied and SetWidthStyle gets no style.
        dtTbl = dtSet.Tables.Add("PriceChangeTable")
        ' Holds a Symeren.Goods object per row. ViewData never fills it, and its zero-width column
        ' style keeps it out of view.
        dtTbl.Columns.Add("goods", System.Type.GetType("Symeren.Goods"))
        dtTbl.Columns.Add("title", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("Product-id", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("SKU", System.Type.GetType("System.String"))
        dtTbl.Columns.Add("ranking", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("quantity", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("HighPrice", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("LowPrice", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("NotPriceChange", System.Type.GetType("System.Boolean"))
        dtTbl.Columns.Add("beforePrice", System.Type.GetType("System.Int32"))   '最後に適用された変更前の価格
        dtTbl.Columns.Add("SiirePrice", System.Type.GetType("System.Int32"))
        dtTbl.Columns.Add("Item-note", System.Type.GetType("System.String"))

        Dim tblStyle As New DataGridTableStyle

        ''// すでに生成されたテーブルを使用する場合
        tblStyle.MappingName = "PriceChangeTable"
        setCtrl(tblStyle, DataGrid1)
        Dim titleCol1 As DataGridColumnStyle = New DataGridTextBoxColumn
        titleCol1.MappingName = "goods"
        titleCol1.HeaderText = "goods"
        titleCol1.Width = 0
        setCtrl(titleCol1, tblStyle)
        Dim titleCol As DataGridColumnStyle = New DataGridTextBoxColumn
        titleCol.MappingName = "title"
        titleCol.HeaderText = "タイトル"
        titleCol.Width = 480
        titleCol.ReadOnly = True
        tblStyle.BackColor = Color.FromArgb(220, 220, 220)
        setCtrl(titleCol, tblStyle)

        Dim productIDCol As DataGridColumnStyle = New DataGridTextBoxColumn
        productIDCol.MappingName = "Product-id"
        productIDCol.HeaderText = "ASIN"
        productIDCol.Width = 100
        productIDCol.ReadOnly = True
        setCtrl(productIDCol, tblStyle)

        Dim sKUCol As DataGridColumnStyle = New DataGridTextBoxColumn
        sKUCol.MappingName = "SKU"
        sKUCol.HeaderText = "SKU"
        sKUCol.Width = 110
        sKUCol.ReadOnly = True
        setCtrl(sKUCol, tblStyle)

        Dim rankingCol As DataGridColumnStyle = New DataGridTextBoxColumn
        rankingCol.MappingName = "ranking"
        rankingCol.HeaderText = "ランク"
        ' The ranking, price and purchase columns take their widths from GetWidth using the
        ' current font-size code and 0 as the starting width. The text columns use fixed pixel
        ' widths instead.
        rankingCol.Width = GetWidth(rankingCol.MappingName, Parameters.DataGridFontSize, 0)
        rankingCol.ReadOnly = True
        setCtrl(rankingCol, tblStyle)

        Dim quantityCol As DataGridColumnStyle = New DataGridTextBoxColumn
        quantityCol.MappingName = "quantity"
        quantityCol.HeaderText = "在数"
        quantityCol.Width = 40
        quantityCol.ReadOnly = True
        setCtrl(quantityCol, tblStyle)

        Dim highpriceCol As DataGridColumnStyle = New DataGridTextBoxColumn
        highpriceCol.MappingName = "HighPrice"
        highpriceCol.HeaderText = "上限"
        highpriceCol.Width = GetWidth(highpriceCol.MappingName, Parameters.DataGridFontSize, 0)
        highpriceCol.ReadOnly = True
        setCtrl(highpriceCol, tblStyle)

        Dim lowpriceCol As DataGridColumnStyle = New DataGridTextBoxColumn
        lowpriceCol.MappingName = "LowPrice"
        lowpriceCol.HeaderText = "下限"
        lowpriceCol.Width = GetWidth(lowpriceCol.MappingName, Parameters.DataGridFontSize, 0)
        lowpriceCol.ReadOnly = True
        setCtrl(lowpriceCol, tblStyle)

        Dim NGpriceCol As DataGridColumnStyle = New DataGridBoolColumn
        NGpriceCol.MappingName = "NotPriceChange"
        NGpriceCol.HeaderText = "価最除"
        NGpriceCol.Width = 45

        NGpriceCol.ReadOnly = True
        ' With nulls disallowed, the check box shows only two states, checked or unchecked.
        CType(NGpriceCol, DataGridBoolColumn).AllowNull = False
        setCtrl(NGpriceCol, tblStyle)


        Dim beforeCol As DataGridColumnStyle = New DataGridTextBoxColumn
        beforeCol.MappingName = "beforePrice"
        beforeCol.HeaderText = "改前"
        beforeCol.Width = GetWidth(beforeCol.MappingName, Parameters.DataGridFontSize, 0)
        beforeCol.ReadOnly = True
        setCtrl(beforeCol, tblStyle)

        Dim SiireCol As DataGridColumnStyle = New DataGridTextBoxColumn
        SiireCol.MappingName = "SiirePrice"
        SiireCol.HeaderText = "仕入"
        SiireCol.Width = GetWidth(SiireCol.MappingName, Parameters.DataGridFontSize, 0)
        SiireCol.ReadOnly = True
        setCtrl(SiireCol, tblStyle)

        Dim NoteCol As DataGridColumnStyle = New DataGridTextBoxColumn
        NoteCol.MappingName = "Item-note"
        NoteCol.HeaderText = "コメント"
        NoteCol.Width = 600
        NoteCol.ReadOnly = True
        tblStyle.BackColor = Color.FromArgb(220, 220, 220)
        setCtrl(NoteCol, tblStyle)

    End Sub
    ''' <summary>
    ''' Appends one record to LimitOverLog.txt in a per-day folder under BackUp. The folder name is
    ''' the short date with its slashes removed. The row must have title, condition, Product-id,
    ''' SKU, goods, afterPrice and shippingPrice columns, which the table built in
    ''' createDataSetLimit lacks. The goods value is read late-bound for CurrentPrice, myAmazonPrice
    ''' and ProcRec1 to ProcRec5. Any failure, including a missing folder or column, goes to
    ''' ErrorLog and is not rethrown.
    ''' </summary>
    Public Shared Sub SaveProcRec(DtRow As DataRow)
        Try
            Dim FileName As String = SymerenFolder & "\BackUp\" & NowDate_bak.ToShortDateString.Replace("/", "") & "\" & "LimitOverLog.txt"

            ' True opens the file in append mode, so records from one day pile up in the same
            ' file. The text is written with code page 932 (Shift_JIS).
            Using sr As New StreamWriter(FileName, True, System.Text.Encoding.GetEncoding(932))
            Dim strLine As String = DtRow("title") & vbCrLf & DtRow("condition") & " " & DtRow("Product-id") & vbCrLf & DtRow("SKU") _
            & vbCrLf & "せど楽DB内価格：" & DtRow("goods").CurrentPrice & "　アマゾン取得価格：" & DtRow("goods").myAmazonPrice & vbCrLf _
            & "------------------------------------------------------------------------" & vbCrLf _
            & vbCrLf & DtRow("goods").ProcRec1 & DtRow("goods").ProcRec2 & DtRow("goods").ProcRec3 & DtRow("goods").ProcRec4 & DtRow("goods").ProcRec5 & vbCrLf _
            & "改後価格:" & DtRow("afterPrice") & "+" & DtRow("shippingPrice") & "円" & vbCrLf _
            & Version
            ' Existing semicolons are escaped first so that the semicolon can stand for a line
            ' break. For example "a;b" followed by a CRLF and "c" is written as "a:::::b;c", one
            ' record per physical line.
            strLine = strLine.Replace(";", ":::::")
            sr.WriteLine(strLine.Replace(vbCrLf, ";"))
            sr.Close()
            End Using

        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds and appends exactly the same record, to the same file, as SaveProcRec.
    ''' </summary>
    Public Shared Sub SaveProcRecDebug(DtRow As DataRow)
        Try
            Dim FileName As String = SymerenFolder & "\BackUp\" & NowDate_bak.ToShortDateString.Replace("/", "") & "\" & "LimitOverLog.txt"

            Using sr As New StreamWriter(FileName, True, System.Text.Encoding.GetEncoding(932))
            Dim strLine As String = DtRow("title") & vbCrLf & DtRow("condition") & " " & DtRow("Product-id") & vbCrLf & DtRow("SKU") _
            & vbCrLf & "せど楽DB内価格：" & DtRow("goods").CurrentPrice & "　アマゾン取得価格：" & DtRow("goods").myAmazonPrice & vbCrLf _
            & "------------------------------------------------------------------------" & vbCrLf _
            & vbCrLf & DtRow("goods").ProcRec1 & DtRow("goods").ProcRec2 & DtRow("goods").ProcRec3 & DtRow("goods").ProcRec4 & DtRow("goods").ProcRec5 & vbCrLf _
            & "改後価格:" & DtRow("afterPrice") & "+" & DtRow("shippingPrice") & "円" & vbCrLf _
            & Version
            strLine = strLine.Replace(";", ":::::")
            sr.WriteLine(strLine.Replace(vbCrLf, ";"))
            sr.Close()
            End Using

        Catch ex As Exception
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when this user's PasswordID is listed in a remote tab-separated text file. If
    ''' that line has a second field, the address reported by a second remote page must also match
    ''' it. A match triggers one logging request. Any exception leaves rtn as it was, so a failure
    ''' before a match returns False, while a failure in the logging request after a match still
    ''' returns True.
    ''' </summary>
    Private Function getEmergencySignal() As Boolean
        Dim rtn As Boolean = False

        setCtrl(Cursors.WaitCursor, Cursor)
        Dim str_cus As String
        Try
            Dim wc As New System.Net.WebClient

            '自分のパスワードIDを取得
            Dim myPasswordID As String
            myPasswordID = PasswordID.ToString
            'アクセス
            Dim stream As Stream = wc.OpenRead(UtilAzure.VendorUrl("https://www.vendor.example/app/Users/es.txt"))
            Dim encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
            Dim reader As New StreamReader(stream, encoding)
            Dim content As String = reader.ReadToEnd()

            reader.Close()
            stream.Close()

            'テキスト分割
            Dim strReader As New StringReader(content)

            Do
                Dim stLine As String = strReader.ReadLine()

                If stLine Is Nothing Then
                    Exit Do
                End If

                ' Field 0 is compared with the password ID; an optional field 1 carries the
                ' address to check.
                Dim stAryTemp As String() = stLine.Split(vbTab)
                'キー部分で該当するパスワードIDを検索,一致したら情報取得
                If stAryTemp(0) = myPasswordID Then
                    If stAryTemp.Length > 1 Then
                        'IPチェック
                        Dim wc_rem As New System.Net.WebClient
                        str_cus = UtilAzure.VendorUrl("https://www.vendor.example/kakunin.php")
                        'アクセス
                        Dim stream_rem As Stream = wc_rem.OpenRead(str_cus)
                        Dim encoding_rem As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
                        Dim reader_rem As New StreamReader(stream_rem, encoding_rem)
                        Dim content_rem As String = reader_rem.ReadToEnd()

                        reader_rem.Close()
                        stream_rem.Close()
                        'テキスト分割
                        Dim strReader_rem As New StringReader(content_rem)

                        Dim stLine_rem As String
                        Dim stAryTemp_rem As String()

                        stLine_rem = strReader_rem.ReadLine()
                        strReader_rem.Close()

                        ' Only the first line of the reply is read. It must be "REMOTE_ADDR", a
                        ' tab, then the address for it to count as a match.
                        stAryTemp_rem = stLine_rem.Split(vbTab)

                        If stAryTemp_rem(0) = "REMOTE_ADDR" AndAlso stAryTemp_rem(1) = stAryTemp(1) Then
                            '該当の設定項目を取得できた
                            rtn = True
                            Exit Do
                        End If
                    Else
                        '登録出来る場合
                        rtn = True
                        Exit Do
                    End If

                End If

            Loop

            strReader.Close()

            '“ES"通信成功
            If rtn Then
                Dim myLastLogtime As DateTime = Now
                Dim mesmes As String = "ES受信"
                ' Reports success with the seller ID, password ID, Mk2Status, a fixed message and
                ' the current time. The values are concatenated into the query string without
                ' encoding.
                Dim URL As String = UtilAzure.VendorUrl("https://www.vendor.example/mk2log.php?sellerid=") & SellerID & "&passwordid=" & PasswordID & "&status=" & Mk2Status & "&mesmes=" & mesmes & "&uptime=" & Format(Now, "yyyy-MM-ddTHH:mm:ss")
                stream = wc.OpenRead(URL)
                stream.Close()
            End If
        Catch ex As Exception

        End Try
        setCtrl(Cursors.Default, Cursor)
        Return rtn
    End Function

    ''' <summary>
    ''' Copies every in-stock goods row into a table named after SellerID in the database reached
    ''' through WriteDBRam25. Text fields have single quotes doubled. Category, FNSKU, COD and
    ''' shipping get fixed values, and the purchase date is a fixed literal.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        Dim DtSet1 As DataSet = ReadDB("SELECT * FROM goods WHERE goods.Quantity>0", "goods")

        If Not DtSet1 Is Nothing Then
            For Each DtRow As DataRow In DtSet1.Tables(0).Rows

                WriteDBRam25("INSERT INTO " & SellerID & "(SKU, ASIN, Price, ItemCondition, ItemNote, Quantity, WillShipInternationally, UpperLimit, LowerLimit, Cate, isFBA, FNSKU, CODCVS, Shipping, PurchasePrice, PurchaseDate, isNotPriceChange) VALUES ('" _
                            & Convert.ToString(DtRow("SKU")).Replace("'", "''") & "', '" _
                            & Convert.ToString(DtRow("Product-id")).Replace("'", "''") & "', " _
                            & DtRow("CurrentPrice") & ", '" _
                            & Convert.ToString(DtRow("Item-condition")).Replace("'", "''") & "', '" _
                            & Convert.ToString(DtRow("Item-note")).Replace("'", "''") & "', " _
                            & DtRow("Quantity") & "," _
                            & DtRow("Will-Ship-Internationally") & ", " _
                            & DtRow("HighPrice") & ", " _
                            & DtRow("LowPrice") & ", '" _
                            & "---" & "', " _
                            & IIf(DtRow("Media") = "FBA", 1, 0) & ", '" _
                            & "FNSKU" & "', '" _
                            & "COD" & "', " _
                            & "0" & ", " _
                            & DtRow("PurchasePrice") & ", '" _
                            & "2013-01-01" & "', " _
                            & IIf(DtRow("NotPriceChange") = "False", 0, 1) _
                            & ")", 2)

            Next
        End If
    End Sub

    ''' <summary>
    ''' SynchronizingObject makes the timer raise its events on the thread that owns this form, so
    ''' its handler can touch controls directly.
    ''' </summary>
    Private Sub ProcessSpecificTimerError()
        Me.SaitekikaTimer.SynchronizingObject = Me
    End Sub

    Private Sub rdoFontLarge_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoFontLarge.Click
        ' Code 1 means the large font. If it is already active, nothing is reloaded.
        If Parameters.DataGridFontSize = 1 Then
            Exit Sub
        End If
        ChangeFontSize()
    End Sub

    Private Sub rdoFontSmall_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rdoFontSmall.Click
        If Parameters.DataGridFontSize = 2 Then
            Exit Sub
        End If
        ChangeFontSize()
    End Sub

    ''' <summary>
    ''' Large checked gives code 1, and anything else gives code 2. The code is saved before the
    ''' style is reapplied, because SetFont and SetWidthStyle read it from Parameters.
    ''' </summary>
    Private Sub ChangeFontSize()
        Dim newFontSize As Integer = 1
        If rdoFontLarge.Checked = False Then
            newFontSize = 2
        End If
        Parameters.DataGridFontSize = newFontSize
        ChangeDataGridStyle()
    End Sub

    Private Sub ChangeDataGridStyle()
        SetFont()
        SetWidthStyle()
    End Sub

    Private Sub SetFont()
        If Parameters.DataGridFontSize = 1 Then
            ' Code 1 uses 11.25 point and any other code uses 9 point, both in the same face and
            ' character set.
            DataGrid1.Font = New Font("MS UI Gothic", 11.25!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Else
            DataGrid1.Font = New Font("MS UI Gothic", 9!, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        End If
    End Sub

    ''' <summary>
    ''' Passes each column's current width to GetWidth together with the new font-size code. The
    ''' style must already exist under "PriceChangeTable", as created by createDataSetLimit.
    ''' </summary>
    Private Sub SetWidthStyle()
        For Each dgcStyle As DataGridColumnStyle In DataGrid1.TableStyles("PriceChangeTable").GridColumnStyles
            dgcStyle.Width = GetWidth(dgcStyle.MappingName, Parameters.DataGridFontSize, dgcStyle.Width)
        Next
    End Sub

End Class
End Namespace
