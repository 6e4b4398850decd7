' This partial form class turns scanner or typed input into new grid rows for a listing form. It
' gives each row a generated SKU, builds the category comment tabs and the default combo values
' from Parameters, and saves any rows not yet uploaded when the form closes. A colon-separated
' command in UtilSymeren.RemoteProgram can run the form unattended: it selects a category tab,
' adds the ASIN, fetches the data, uploads and then closes. The SKU counter is kept in
' Parameters.SKUpre and Parameters.SKUpost. GetSKUNo reads them to propose the next SKU, and
' SaveSKU writes them back, so each add calls GetSKUNo before SaveSKU. setCommentDic and
' setSKUPreDic must fill CommentDic and SKUPreList before setCommentTag builds the tabs and before
' GetSKUNo looks up a tab's prefix.
Imports System.Drawing.Imaging
Imports Symeren.DataBase
Imports System.Text.RegularExpressions
Imports System.Text
Imports VBReport.PageReport
Imports Symeren

Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

#Region "イベント"
#End Region

#Region " フィールド "

#End Region


    ''' <summary>
    ''' Title CommandFileは、出力フォルダ内にあってEXE起動後にすぐ読み込まれ非同期で実行する、としていたが、
    ''' SelvotroSyuppin用として使っている時に書式が古いバージョンやリモートプログラムではない時に反応して、
    ''' 勝手にシステム終了してしまう事を避けるため、フォームLoad内でもっとも最後に読み込まれる形に変更した
    ''' </summary>
    Private Sub ReadRemoteCommand(sender As Object, e As EventArgs)
        ' Each colon-separated segment is checked for a keyword, and CATEGORY and ASIN carry their
        ' value after a comma. For example, "EXHIBIT:CATEGORY,Books:ASIN,B000X" sets the command
        ' to EXHIBIT, the category to Books and the ASIN to B000X.
        Dim Message() = UtilSymeren.RemoteProgram.Split(CChar(":"))
        For Each s As String In Message
            If s.Contains("EXHIBIT") Then
                ' ----------------------------------------------------------------------------
                ' 「EXHIBIT」処理
                ' ----------------------------------------------------------------------------
                RemoteOrderCommand = "EXHIBIT"
            ElseIf s.Contains("CATEGORY") Then
                ' ----------------------------------------------------------------------------
                ' EXHIBIT内のカテゴリー情報取得
                ' ----------------------------------------------------------------------------
                Dim strmessage = s.Split(",")
                ' Only the second comma field is kept, and anything after a further comma is
                ' ignored.
                RemoteOrderCategory = strmessage(1)
            ElseIf s.Contains("ASIN") Then
                ' ----------------------------------------------------------------------------
                ' EXHIBIT内のASIN情報取得
                ' ----------------------------------------------------------------------------
                Dim strmessage = s.Split(",")
                RemoteOrderASIN = strmessage(1)
            End If
        Next

        ' The unattended run needs a tab whose Name equals the category; setCommentTag sets each
        ' Name from a CommentDic key. If several tabs matched, the last one would stay selected.
        If UtilSymeren.RemoteProgram.Contains("EXHIBIT") Then
            Dim isExistCategory As Boolean = False
            For i As Integer = 0 To tabComment.TabCount - 1
                If tabComment.TabPages(i).Name = RemoteOrderCategory Then
                    tabComment.SelectedIndex = i
                    isExistCategory = True
                End If
            Next
            If isExistCategory Then
                ' Order matters here. The row is added first, then RemoteProgram is emptied so
                ' later reads no longer see EXHIBIT, then data is fetched and uploaded before the
                ' form closes.
                txtInput.Text = RemoteOrderASIN
                btnTuika_Click(sender, e)
                If UtilSymeren.RemoteProgram.Contains("EXHIBIT") Then
                    UtilSymeren.RemoteProgram = ""
                End If
                btnDataGet_Click(sender, e)
                btnUpload_Click(sender, e)
                Me.Close()
            Else
                ' When no tab matches, status 1014 is reported and the form closes without adding
                ' a row.
                UtilSymeren.PutRemoteOrderStatus(1014)
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' グリッドの列幅をセットします。
    ''' </summary>
    Private Sub setHeader()
        ' Mono's grid makes its columns only when bound, not when the first Add gives the list its item type.
        If dgvInputData.Columns.Count = 0 Then dgvInputData.DataSource = Nothing : dgvInputData.DataSource = datasource
        ' Each column key is a property name of the bound SyuppinGoodsInfo. A key that is not
        ' among the bound columns makes the lookup return Nothing, and the width assignment then
        ' throws.
        dgvInputData.Columns("入力").Width = 130
        dgvInputData.Columns("SKU").Width = 120
        dgvInputData.Columns("ｶﾃｺﾞﾘｰ").Width = 60
        dgvInputData.Columns("せど楽ｺﾝﾃﾞｨｼｮﾝ").Width = 65
        dgvInputData.Columns("Ａｍａｚｏｎｺﾝﾃﾞｨｼｮﾝ").Width = 80
        dgvInputData.Columns("コメント").Width = 240
        dgvInputData.Columns("価格").Width = 70
        dgvInputData.Columns("最適化").Width = 50
        dgvInputData.Columns("仕入").Width = 50
        dgvInputData.Columns("数量").Width = 30
        dgvInputData.Columns("下限").Width = 70
        dgvInputData.Columns("上限").Width = 70
        dgvInputData.Columns("設定送料").Width = 40
        dgvInputData.Columns("コンビニ").Width = 30
        dgvInputData.Columns("代引き").Width = 30
        dgvInputData.Columns("海外").Width = 50
        dgvInputData.Columns("ASIN").Width = 110
        dgvInputData.Columns("タイトル").Width = 220
        dgvInputData.Columns("ﾗﾝｷﾝｸﾞ").Width = 80
        dgvInputData.Columns("総出品数").Width = 40
        dgvInputData.Columns("実際送料").Width = 40
        dgvInputData.Columns("Aｶﾃｺﾞﾘ").Width = 60
        dgvInputData.Columns("新品Cart").Width = 110
        dgvInputData.Columns("中古Cart").Width = 60
        dgvInputData.Columns("他１ｺﾝﾃﾞ").Width = 50
        dgvInputData.Columns("他１価格").Width = 110
        dgvInputData.Columns("他２ｺﾝﾃﾞ").Width = 50
        dgvInputData.Columns("他２価格").Width = 110
        dgvInputData.Columns("他３ｺﾝﾃﾞ").Width = 50
        dgvInputData.Columns("他３価格").Width = 110
        dgvInputData.Columns("他４ｺﾝﾃﾞ").Width = 50
        dgvInputData.Columns("他４価格").Width = 110
        dgvInputData.Columns("他５ｺﾝﾃﾞ").Width = 50
        dgvInputData.Columns("他５価格").Width = 110
    End Sub

    ''' <summary>
    ''' 「追加」ボタンClickイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub btnTuika_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTuika.Click
        Try
            ' When the button reads 新規, a click only moves the selection to the last, empty row;
            ' init sets the text back to 追加.
            If btnTuika.Text = "新規" Then
                dgvInputData.Rows(dgvInputData.Rows.Count - 1).Selected = True
                Return
            End If

            ' A new item may only be added from the empty last row. A single selected row with a
            ' value in its first cell is an existing item, so the add is refused.
            If dgvInputData.SelectedRows.Count = 1 AndAlso dgvInputData.SelectedRows(0).Cells(0).Value IsNot Nothing Then
                MsgBox("この位置では、商品追加できません。" & vbCrLf & "最後の空欄行を選択してください。", MsgBoxStyle.Critical, "警告メッセージ")
                Return
            End If

            If txtInput.Text.Trim.Length > 0 Then
                '入力欄に入っているデータを全てアルファベットにて全て半角大文字に変換する。
                Dim Input As String = txtInput.Text.Trim.Replace("-", "")
                ' After hyphens are removed, a 12- or 13-digit number is kept as a barcode number;
                ' anything else is upper-cased. For example, "978-4-12-345678-9" becomes
                ' "9784123456789", which is 13 digits and stays as it is.
                If (Input.Length = 13 OrElse Input.Length = 12) AndAlso IsNumeric(Input) Then
                    txtInput.Text = Input
                Else
                    Input = Input.ToUpper

                    txtInput.Text = Input
                    txtInput.SelectionStart = 0
                End If

                ' The tab index is saved because init rebuilds the tabs through setCommentTag,
                ' which reselects NowTabIndex.
                NowTabIndex = tabComment.SelectedIndex
                ' A typed SKU that is already in use is cleared, so GetSKUNo generates a new one
                ' instead.
                If txtSKU.Text.Trim.Length > 0 AndAlso isDoubleSKU(txtSKU.Text.Trim) Then
                    txtSKU.Text = ""
                End If

                Dim tmpSGI As New SyuppinGoodsInfo
                tmpSGI.GD = New Goods
                If isFBA Then
                    tmpSGI.GD.Media = "FBA"
                Else
                    tmpSGI.GD.Media = ""
                End If

                tmpSGI.GD.ProductIdType = 1
                tmpSGI.入力 = txtInput.Text.Trim

                ' GetSKUNo only proposes a SKU. SaveSKU checks it for duplicates again, throws if
                ' it is taken, and stores the counter in Parameters so the next call continues
                ' from it.
                Dim SKU As String = GetSKUNo()
                tmpSGI.SKU = SKU

                SaveSKU(True, SKU, tmpSGI)

                tmpSGI.GD.SKU = tmpSGI.SKU

                setSGI(tmpSGI)
                ' Without its empty last row while the item goes in: Mono's grid would move onto that row
                ' when the list gets its first item, and add a blank item there.
                dgvInputData.AllowUserToAddRows = False
                datasource.Add(tmpSGI)
                dgvInputData.AllowUserToAddRows = True

                ' setHeader also creates the columns if there are none yet. Selecting the last row
                ' afterwards lets the next add pass the check on the selected row.
                setHeader()
                init()
                dgvInputData.Rows(dgvInputData.Rows.Count - 1).Selected = True
                txtInput.Focus()
                tabComment.SelectedIndex = NowTabIndex

            End If
        Catch ex As Exception
            ' Errors are logged, and no dialog is shown while a remote EXHIBIT command runs.
            UtilSymeren.ErrorLog(ex.ToString, False)
            If RemoteOrderCommand = "EXHIBIT" Then
            Else
                MsgBox(ex.ToString)
            End If
        End Try


    End Sub

    Private Sub txtInput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyDown
        ' With auto-add on, Enter in the input box runs the same add as the button.
        If isAutoTuika AndAlso e.KeyCode = Keys.Return Then
            btnTuika_Click(sender, e)

        End If
    End Sub

    Private Function ConvertScana(ByVal value As String) As String

        ' --------------------------------------------------------------------------------------------------------
        ' ISBNチェック
        ' --------------------------------------------------------------------------------------------------------
        Dim regex As New Regex("\d")
        ' For an empty string this is 0 divided by 0, which gives NaN; NaN > 0.5 is False, so the
        ' value is returned unchanged.
        Dim Numerical As Double = regex.Matches(value).Count / value.Length

        If Numerical > 0.5 Then

            If value.Contains("BN") Then
                ' BNがスキャナ直読するか否かで２通りあるみたいです。
                value = value.Replace("-", "")
                value = value.Replace("ー", "")
                value = value.Replace("￣", "")
                value = value.Replace("―", "")
                value = value.Replace("‐", "")
                value = value.Replace("～", "")
                value = value.Replace("‐", "")
                value = value.Replace("－", "")
                value = value.Replace("一", "")
                value = value.Replace(" ", "")
                value = value.Replace("　", "")

                value = subCheck(value)

                value = value.Substring(value.IndexOf("BN") + 2, value.Length - (value.IndexOf("BN") + 2))
                ' A value starting with 978 with at least 13 characters keeps its first 13. Any
                ' other value with at least 10 characters keeps its first 10, and a shorter value
                ' stays whole.
                If value.StartsWith("978") AndAlso value.Length > 12 Then
                    value = value.Substring(0, 13)
                ElseIf value.Length > 9 Then
                    value = value.Substring(0, 10)

                End If

                Return value
            Else
                ' ここを通るのは、基本「ISBNバーコードの数字同時直読モード」みたいです。
                value = subCheck(value)

                ' Without BN, a value longer than 12 characters that holds ten digits in a row is
                ' cut down. If "491" starts a tail longer than 12 characters, the value is cut
                ' from there to 13 characters. Then the first run of 13 digits is kept, or else
                ' the first 13 characters. For example, "X9784123456789Y" becomes "9784123456789".
                Dim regex2 As New Regex("\d{10}")
                If regex2.Matches(value).Count > 0 AndAlso value.Length > 12 Then
                    If value.Contains("491") AndAlso value.Length - value.IndexOf("491") > 12 Then
                        value = value.Substring(value.IndexOf("491"), value.Length - value.IndexOf("491"))
                        If value.Length > 12 Then
                            value = value.Substring(0, 13)
                        End If
                    End If

                    Dim regex13 As New Regex("\d{13}")
                    If regex13.Matches(value).Count > 0 Then
                        value = value.Substring(regex13.Match(value).Index, 13)
                    Else
                        value = value.Substring(0, 13)

                    End If
                End If

            End If
        End If


        Return value
    End Function

    Private Function subCheck(ByVal value As String) As String
        value = value.Replace(" ", "")
        value = value.Replace("　", "")

        value = value.Replace("L", 1)
        value = value.Replace("I", 1)

        value = value.Replace("O", 0)

        'ピリオド、カンマ類を削除
        value = value.Replace(".", "")
        value = value.Replace("．", "")
        value = value.Replace("・", "")
        value = value.Replace(",", "")
        value = value.Replace("，", "")
        value = value.Replace("""", "")
        value = value.Replace("^", "")
        value = value.Replace("~", "")

        Return value
    End Function

    ''' <summary>
    ''' 表示する内容を初期化
    ''' </summary>
    Private Sub init()
        ' The default indices come from setSiireKingaku and setHaisouryou. A negative default
        ' clears the combo text, and setting SelectedIndex to -1 clears the selection. The
        ' delivery fee combo is not touched in FBA mode.
        btnTuika.Text = "追加"
        txtInput.Text = ""
        txtSKU.Text = ""
        txtKakaku.Text = ""
        setCommentTag()
        If SiireDefaultIndex < 0 Then
            cmbSiire.Text = ""
        End If
        cmbSiire.SelectedIndex = SiireDefaultIndex

        If isFBA = False Then
            If HaisouryouDefaultIndex < 0 Then
                cmbHaisou.Text = ""
            Else
                cmbHaisou.SelectedIndex = HaisouryouDefaultIndex
            End If
        End If

        If KagenDefaultIndex < 0 Then
            cmbKagen.Text = ""
        End If
        cmbKagen.SelectedIndex = KagenDefaultIndex

        If JogenDefaultIndex < 0 Then
            cmbJogen.Text = ""
        End If
        cmbJogen.SelectedIndex = JogenDefaultIndex

        If isFBA Then
            cmbKaigaiHassou.SelectedIndex = Parameters.SelvotroFBAKaigaiHassou
        Else
            cmbKaigaiHassou.SelectedIndex = Parameters.SelvotroKaigaiHassou
        End If

        cmbSaitekika.SelectedIndex = 0
        numSuryo.Value = 1
        ' A configured ship group is selected by its item value; otherwise nothing is selected.
        If Not Parameters.SelvotroShipGroup = "" Then
            cmbShipGroup.SelectedItem = Parameters.SelvotroShipGroup
        Else
            cmbShipGroup.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' SKU前方の略語
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub setSKUPreDic()
        ' The setting is parsed as "key:value" pairs separated by commas, for example
        ' "Books:BK,Music:MU". Pairs without a colon are skipped, and a repeated key overwrites
        ' the earlier value. GetSKUNo and SaveSKU look up keys by tab text, so keys are expected
        ' to match the CommentDic keys.
        Dim value As String
        If isFBA Then
            value = Parameters.SKUprefixFBA
        Else
            value = Parameters.SKUprefix
        End If

        SKUPreList.Clear()
        If Not value = "" Then
            Dim SKUTxt As String() = value.Split(",")
            For Each Str As String In SKUTxt
                If Str.Contains(":") Then
                    '2008/09/22 例外になる事があったので修正 Start
                    SKUPreList(Str.Split(":")(0).Trim) = Str.Split(":")(1).Trim
                    '2008/09/22 End
                End If
            Next

        End If

    End Sub
    Public Sub setCommentDic()
        Dim COstr As String
        If isFBA Then
            COstr = Parameters.SelvotroFBAComment
        Else
            COstr = Parameters.SelvotroComment
        End If

        ' Only the text between the first and second colon becomes the value, so "a:b:c" stores
        ' "b" under "a".
        Dim txts As String() = COstr.Split(",")

        CommentDic.Clear()

        For Each s As String In txts
            If s.Contains(":") Then
                CommentDic.Add(s.Split(":")(0).Trim, s.Split(":")(1).Trim)
            End If
        Next

    End Sub

    Public Sub setCommentTag()

        'XMLコメント用
        RemoteCategoryList = ""

        ' Old pages are removed and disposed before the rebuild, so repeated calls do not pile up
        ' pages and text boxes. One page is then made for each CommentDic entry, and
        ' RemoteCategoryList gets the keys joined by commas.
        Dim oldPages As TabPage() = tabComment.TabPages.Cast(Of TabPage)().ToArray()
        tabComment.TabPages.Clear()
        For Each oldPage As TabPage In oldPages
            oldPage.Dispose()
        Next

        For Each i As KeyValuePair(Of String, String) In CommentDic
            Dim myPage As New TabPage
            myPage.Text = i.Key.Trim
            myPage.Name = i.Key.Trim

            'XML用文字列処理
            If RemoteCategoryList = "" Then
                RemoteCategoryList &= i.Key.Trim
            Else
                RemoteCategoryList &= "," & i.Key.Trim
            End If

            Dim myText As New TextBox
            myText.Multiline = True
            myText.ScrollBars = ScrollBars.Vertical
            myText.Text = i.Value.Trim
            myPage.Controls.Add(myText)
            ' The text box fills the tab control less a small margin, so it follows the control's
            ' size at the time of the rebuild.
            myText.SetBounds(0, 0, tabComment.Width - 9, tabComment.Height - 20)
            tabComment.TabPages.Add(myPage)

            AddHandler myText.Click, AddressOf myText_Click
            AddHandler myText.KeyDown, AddressOf myText_KeyDown
            AddHandler myText.TextChanged, AddressOf myText_TextChanged
        Next

        tabComment_SelectedIndexChanged(Nothing, Nothing)
        tabComment.SelectedIndex = NowTabIndex


    End Sub

    ''' <summary>
    ''' 出品商品のSKUNOを、取得する
    ''' </summary>
    ''' <returns></returns>
    Private Function GetSKUNo() As String
        Dim strSKUNo As String
        Dim strTmpSKUNo As String

        ' A typed SKU is returned as it is, without a duplicate check; SaveSKU does that check
        ' afterwards.
        If txtSKU.Text.Trim() <> "" Then
            strSKUNo = txtSKU.Text.Trim()
            Return strSKUNo
        End If


        Dim SKUpre As String = Parameters.SKUpre
        Dim SKUpost As String = Parameters.SKUpost

        ' In the 「２．すべて許可」 mode, the number is the trailing digits of SKUpost plus one, keeping
        ' their width. The result is the tab's SKUPreList prefix, then SKUpre, then that number.
        ' For example, SKUpost "A007" gives "007", the format "000" and "008".
        If DataBase.dbEnvironment.Environment.OSKUPrefix = "２．すべて許可" Then

            Dim regex As New Regex("[\d]+$")
            Dim mC As MatchCollection = regex.Matches(SKUpost)
            If mC.Count > 0 Then
                SKUpost = mC(0).ToString
                Dim strFormat As String = ""
                ' One zero for each digit keeps leading zeros: "099" becomes "100", while "999"
                ' becomes "1000" because Format widens as needed.
                For i As Integer = 0 To SKUpost.Length - 1
                    strFormat &= "0"
                Next
                If SKUpost.Length = 0 Then
                    SKUpost = ""
                Else
                    SKUpost = Format(CDec(SKUpost) + 1, strFormat)
                End If

                strTmpSKUNo = SKUPreList(tabComment.SelectedTab.Text) & SKUpre & SKUpost

                Dim No As Decimal
                If SKUpost = "" Then
                    No = 0
                    strFormat = "00"
                Else
                    No = CDec(SKUpost)
                End If

                ' The number is raised until neither the goods table nor another grid row holds
                ' the candidate.
                Do While isDoubleSKU(strTmpSKUNo)
                    No += 1
                    strTmpSKUNo = SKUPreList(tabComment.SelectedTab.Text) & SKUpre & Format(No, strFormat)
                Loop

            Else
                ' Reached when SKUpost has no trailing digits. An empty SKUpost starts at 0 with a
                ' two-digit format, giving SKUpre followed by "00", and counts upward past used
                ' numbers.
                Dim No As Decimal
                Dim strFormat2 As String
                If SKUpost = "" Then
                    No = 0
                    strFormat2 = "00"
                Else
                    No = CDec(SKUpost)
                End If
                strTmpSKUNo = SKUpre & Format(No, strFormat2)
                Do While isDoubleSKU(strTmpSKUNo)
                    No += 1
                    strTmpSKUNo = SKUpre & Format(No, strFormat2)
                Loop
            End If
        Else

            ' In the date mode, SKUs look like yyyyMMdd-NNN. The regex looks for a yMMdd-like run
            ' of five characters in SKUpre.
            Dim regexYMD As New Regex("[0-9][0-1][0-9][0-3][0-9]")

            Dim strNo As String
            ' Numbering restarts at 001 when SKUpre is empty, does not look dated, or ends in six
            ' characters other than the yyMMdd of three hours ago. So at 02:00, a SKUpre carrying
            ' the previous day's date still continues its count.
            If SKUpre Is Nothing OrElse SKUpre = "" OrElse (regexYMD.Match(SKUpre).Success AndAlso SKUpre.Substring(SKUpre.Length - 6, 6) <> Format(Now.AddHours(-3), "yyMMdd") OrElse Not regexYMD.Match(SKUpre).Success) Then
                ' 000スタート
                strNo = "001"
                isChangeDateFirst = True
            Else

                ' When continuing, SKUpost "007" becomes "008". isChangeDateFirst records whether
                ' a fresh day's numbering began.
                strNo = Format(CInt(SKUpost) + 1, "000")

                isChangeDateFirst = False
            End If

            Dim strToday As String = Format(Now, "yyyyMMdd")
            ' The prefix always uses the current date, even when the count continues from the
            ' previous day's SKUpre.
            strTmpSKUNo = strToday & "-" & strNo

            Dim No As Decimal = CDec(strNo)

            Do While isDoubleSKU(strTmpSKUNo)
                No += 1
                strTmpSKUNo = strToday & "-" & Format(No, "000")

            Loop

        End If

        Return strTmpSKUNo
    End Function

    ''' <summary>
    ''' SKUの重複をチェックする
    ''' </summary>
    ''' <param name="strTmpSKUNo"></param>
    ''' <returns></returns>
    Private Function isDoubleSKU(ByVal strTmpSKUNo As String) As Boolean
        'SQLインジェクション対応 2010/01/21
        strTmpSKUNo = Replace(strTmpSKUNo, "'", "''", 1, -1, CompareMethod.Text)
        ' Single quotes are doubled because the SKU is placed inside a quoted SQL literal.
        If strTmpSKUNo Is Nothing Then
            Throw New ApplicationException("frmSelvotroSyuppin.isDoubleSKU(SKUがNothing) ")
        End If
        Dim dsSKU As DataSet = UtilSymeren.ReadDB("Select SKU From goods where SKU = '" & strTmpSKUNo & "'", "goods")
        Dim dsSGI As DataSet
        Dim isInuputNow As Boolean

        For Each row As DataGridViewRow In dgvInputData.Rows
            ' Cells(1) is the SKU column. The selected row is left out so the row being edited is
            ' not reported as its own duplicate (Mono's SelectedRows leaves out the empty last row).
            If Not row.Cells(1).Value Is Nothing AndAlso row.Cells(1).Value.ToString.Trim = strTmpSKUNo.Trim AndAlso Not row.Selected Then
                isInuputNow = True
                Exit For
            End If
        Next

        ' The SKU counts as taken when the query returns a result that is not Nothing, or when an
        ' unselected grid row holds it.
        Return dsSKU IsNot Nothing Or dsSGI IsNot Nothing Or isInuputNow

    End Function

    ''' <summary>
    ''' The SKU is checked again for duplicates, and then the counter state that GetSKUNo reads next
    ''' is stored.
    ''' </summary>
    Private Sub SaveSKU(ByVal isNew As Boolean, ByVal strTmpSKUNo As String, ByVal SGI As SyuppinGoodsInfo)
        Dim arr() As String = strTmpSKUNo.Split("-")
        If isDoubleSKU(strTmpSKUNo) Then
            Throw New ApplicationException("SKU番号が既に登録されています。修正して下さい。")
        End If

        '2008/09/14　どのパターンでも、前段を記録しておくよう修正
        Dim strPost As String
        If Not Parameters.SKUpost Is Nothing Then

            Dim SKUpost As String = Parameters.SKUpost
            strPost = SKUpost.Trim
        End If

        Dim strPre As String
        If Not Parameters.SKUpre Is Nothing Then
            Dim SKUpre As String = Parameters.SKUpre
            strPre = SKUpre.Trim


        End If

        ' The trailing digits are split off, and the selected tab's prefix is stripped from the
        ' front. For example, with the tab prefix "BK", "BKA012" stores SKUpre "A" and SKUpost
        ' "012", so the next GetSKUNo gives "BKA013".
        If DataBase.dbEnvironment.Environment.OSKUPrefix = "２．すべて許可" Then
            Dim regex As New Regex("[\d]+$")
            Dim mC As MatchCollection = regex.Matches(strTmpSKUNo)
            Dim strNo As String
            Dim strPre1 As String
            If mC.Count > 0 Then
                strNo = mC(0).ToString
                strPre1 = strTmpSKUNo.Substring(0, strTmpSKUNo.Length - strNo.Length)
            Else
                strPre1 = strTmpSKUNo.Trim
                strNo = ""
            End If

            Dim strToday As String
            ' Despite its name, strToday holds the selected tab's SKUPreList prefix here.
            strToday = SKUPreList(tabComment.SelectedTab.Text)

            If Not strToday Is Nothing AndAlso strPre1.IndexOf(strToday) = 0 Then
                strPre1 = strPre1.Substring(strToday.Length, strPre1.Length - strToday.Length)
            End If

            Parameters.SKUpre = strPre1
            Parameters.SKUpost = strNo
        Else
            'SKU入力が無し、または新規の時は一度リセットしてから処理を行う。
            Dim tmpPre As String = Parameters.SKUpre

            ' The date mode requires exactly one hyphen, a non-empty first part and a numeric
            ' second part, such as yyyyMMdd-005.
            If arr.Length <> 2 Then
                Throw New ApplicationException("SKUは、「○○○○○○○○-○○○」の形式で「－（ハイフン）」で区切って入力してください。ハイフンの後は、３桁以内の数値のみです。")
            End If
            '数値部分で０などありえないので、空白ならエラーとする。
            If arr(0) = "" Or arr(1) = "" Or Not IsNumeric(arr(1)) Then
                Throw New ApplicationException("SKUは、「○○○○○○○○-○○○」の形式で「－（ハイフン）」で区切って入力してください。ハイフンの後は、３桁以内の数値のみです。")
            Else

                Parameters.SKUpost = arr(1)
                ' For a new item whose date part differs from the stored SKUpre, SKUpost is reset
                ' to "000", so counting starts again for the new prefix.
                If tmpPre <> arr(0) And isNew Then
                    Parameters.SKUpost = "000"
                End If
                Parameters.SKUpre = arr(0)

            End If

        End If
    End Sub


    Public Sub setCategory()
        Dim array() As String
        cmbCategory.Items.Clear()
        If isFBA Then
            array = Parameters.FBACategoryList.Split(",")
        Else
            array = Parameters.CategoryList.Split(",")
        End If

        ' Non-blank entries are added as they are, without trimming.
        For Each Str As String In array

            If Str.Trim.Length > 0 Then
                cmbCategory.Items.Add(Str)
            End If

        Next

    End Sub

#Region "DefaultData"

    ''' <summary>
    ''' 仕入金額設定
    ''' </summary>
    Public Sub setSiireKingaku()
        Dim intFirstIndex As Integer
        cmbSiire.Items.Clear()
        Dim array() As String
        If isFBA Then
            array = Parameters.SelvotroFBASiireKingaku.Split(",")
        Else
            array = Parameters.SelvotroSiireKingaku.Split(",")
        End If

        Dim isDefaultSet As Boolean
        For Each str As String In array
            ' Only entries that are numeric once "#" is removed are kept, and "#" marks the
            ' default. intFirstIndex counts only kept entries, so it matches the combo index. For
            ' example, "500,#1000,abc,2000" gives the items 500, 1000 and 2000, default index 1
            ' and defSiire 1000. If several entries carry "#", the last one wins.
            If IsNumeric(str.Replace("#", "")) Then
                cmbSiire.Items.Add(str.Replace("#", ""))
                If str.Contains("#") Then
                    SiireDefaultIndex = intFirstIndex
                    defSiire = CInt(str.Replace("#", ""))
                    isDefaultSet = True

                End If
                intFirstIndex += 1
            End If
        Next
        If isDefaultSet Then
            cmbSiire.SelectedIndex = SiireDefaultIndex

        Else
            cmbSiire.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' 配送料設定
    ''' </summary>
    Public Sub setHaisouryou()
        Dim intFirstIndex As Integer

        ' In FBA mode the delivery fee combo and its default are left untouched.
        If isFBA = False Then
            cmbHaisou.Items.Clear()
            Dim array() As String
            array = Parameters.SelvotroHaisouryou.Split(",")


            Dim isDefaultSet As Boolean
            For Each str As String In array
                ' This is parsed the same way as the purchase prices: "#" marks the default, and
                ' the index counts only numeric entries.
                If IsNumeric(str.Replace("#", "")) Then
                    cmbHaisou.Items.Add(str.Replace("#", ""))
                    If str.Contains("#") Then
                        HaisouryouDefaultIndex = intFirstIndex
                        defHaisou = CInt(str.Replace("#", ""))
                        isDefaultSet = True
                    End If
                    intFirstIndex += 1
                End If
            Next

            If isDefaultSet Then
                cmbHaisou.SelectedIndex = HaisouryouDefaultIndex
            Else
                cmbHaisou.Text = ""
            End If
        End If

    End Sub

#End Region
    Private Sub frmSelvotroSyuppin_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        dgvInputData.Bounds = New Rectangle(0, 0, Me.Width - 434, Me.ClientRectangle.Height)

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            If RemoteOrderCommand = "EXHIBIT" Then
            Else
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' フォームクローズ時の制御
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub frmSelvotroSyuppin_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' A remote EXHIBIT run only drops the main form's reference to this form. The save prompt,
        ' the bounds and saveSelvotroComment are all skipped.
        If RemoteOrderCommand = "EXHIBIT" Then
            MainFrm.SelvotroSyuppinFrm = Nothing
            Return
        End If


        Dim isNoData As Boolean
        ' Despite its name, isNoData becomes True when any row has an input value.
        For Each Row As DataGridViewRow In dgvInputData.Rows
            If Not Row.Cells("入力").Value Is Nothing Then
                isNoData = True
                Exit For
            End If
        Next
        If isNoData Then
            If MsgBoxResult.Yes = MsgBox("アップロードしていない商品が存在します。データを保存しますか？" & vbCrLf & "データを保存する場合は「はい」を、データを破棄する場合は「いいえ」を選択してください。", MsgBoxStyle.YesNo, "確認メッセージ") Then
                ' The first line names the mode, and each row with input adds one SGI.ToString
                ' line. Grid row indexes map directly to datasource.List positions.
                Dim strSB As New System.Text.StringBuilder
                If isFBA Then
                    strSB.Append("FBA" & vbCrLf)
                Else
                    strSB.Append("JikoHassou" & vbCrLf)
                End If
                For Each Row As DataGridViewRow In dgvInputData.Rows
                    If Not Row.Cells("入力").Value Is Nothing Then
                        Dim SGI As SyuppinGoodsInfo = datasource.List(Row.Index)
                        ' isMulti records whether more than one product matched, and isGetASIN
                        ' whether an ASIN is already known.
                        If SGI.ListMatchRes IsNot Nothing AndAlso SGI.ListMatchRes.Products IsNot Nothing AndAlso SGI.ListMatchRes.Products.Count > 1 Then
                            SGI.isMulti = True
                        Else
                            SGI.isMulti = False
                        End If
                        If Not SGI.ASIN Is Nothing AndAlso SGI.ASIN.Trim.Length > 0 Then
                            SGI.isGetASIN = True
                        Else
                            SGI.isGetASIN = False
                        End If
                        strSB.Append(SGI.ToString & vbCrLf)
                    End If
                Next
                If strSB.Length > 0 Then
                    ' Only the last character, the LF of the final vbCrLf, is removed.
                    Parameters.SelvotroSGIs = strSB.Remove(strSB.Length - 1, 1).ToString
                End If
            Else
            End If
        End If
        Dim str As String = Me.Bounds.X & "," & Me.Bounds.Y & "," & Me.Bounds.Width & "," & Me.Bounds.Height
        ' Bounds are not stored while the form is minimized, so the last normal position is kept.
        If Not Me.WindowState = FormWindowState.Minimized Then
            Parameters.SelvotroBounds = str.Trim
        End If
        saveSelvotroComment()

        MainFrm.SelvotroSyuppinFrm = Nothing
    End Sub

    Private Sub btnSyousaiSettei_Click(sender As Object, e As EventArgs) Handles btnSyousaiSettei.Click
        Try

            ' The Using block disposes the settings dialog once ShowDialog returns.
            Using frm As New frmSelvotroSyosaiSettei(Me)
                frm.ShowDialog()
            End Using
        Catch ex As Exception
            If Not ex.ToString Is Nothing Then
                UtilSymeren.ErrorLog(ex.ToString, False)
                MsgBox(ex.ToString)
            Else
                UtilSymeren.ErrorLog("エラーメッセージなし。", False)
                RaiseEvent Message("S:疾風出品詳細設定時、エラーメッセージなし。")
                MsgBox("エラーメッセージなし。")
            End If

        End Try

    End Sub

End Class
End Namespace
