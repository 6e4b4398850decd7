' Imports a tab-separated listing file, checks every row against the local goods table and writes
' changes only when every row has passed. The full-column path starts at btnExec_Click. It
' validates each row through Seigousei_Check, which calls Seigousei_Check_JanAsin, getJanToASIN
' and DB_Read. It then writes and uploads an inventory flat file through Amazon_Update and updates
' the goods table through Symeren_Update_Main and its Insert, Update, Delete and Henkan helpers.
' The short-column path starts at btnExecSymeren_Click and uses Seigousei_Check_symeren and
' Symeren_Update_Main_symeren to change only the goods table. Both paths reset and share the
' action counters and blNG, list every row's problems in lstErrorList, and ask for a yes/no
' confirmation before anything is written.
Imports System.IO
Imports System.Text

Namespace Symeren
Public Class frmExcelUpload
    ''' <summary>
    ''' Shared, so handlers attach to the class rather than to one form instance; it is raised once
    ''' when an import starts and once after it completes, with the accepted row count in the second
    ''' message.
    ''' </summary>
    Public Shared Event Message(ByVal strMessage As String)  'イベントの型を定義

    ''' <summary>
    ''' Set only by the constructor that takes a frmMain; the parameterless constructor leaves it
    ''' Nothing.
    ''' </summary>
    Public MainFrm As frmMain
    ''' <summary>
    ''' Per-run tallies of the action codes parsed by the row checks, split by FBA and non-FBA rows.
    ''' They count every row whose action code parsed, even if that row later fails, but they are
    ''' only displayed when no row failed.
    ''' </summary>
    Public intUpdateJikoNum As Integer
    Public intInsertJikoNum As Integer
    Public intDeleteJikoNum As Integer
    Public intUpdateFbaNum As Integer
    Public intInsertFbaNum As Integer
    Public intDeleteFbaNum As Integer
    ''' <summary>
    ''' intHenkanToFbaNum counts code-2 rows whose FBA column says FBA; intHenkanToJikoNum counts
    ''' code-2 rows with any other value there.
    ''' </summary>
    Public intHenkanToFbaNum As Integer
    Public intHenkanToJikoNum As Integer
    ''' <summary>
    ''' Becomes True once any row of the current run fails validation or repeats a SKU; while it is
    ''' True after reading, nothing is written anywhere.
    ''' </summary>
    Public blNG As Boolean

    ''' <summary>
    ''' InitializeComponent must run first so the designer controls exist before the main form
    ''' reference is stored.
    ''' </summary>
    Public Sub New(ByVal _MainFrm As frmMain)
        ' この呼び出しはデザイナーで必要です。
        Call InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MainFrm = _MainFrm
    End Sub
    Public Sub New()

        ' この呼び出しはデザイナーで必要です。
        Call InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Error export stays disabled until a run has put something in the list; the run handlers
    ''' enable it on their failure, cancel and decline paths.
    ''' </summary>
    Private Sub frmExcelUpload_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        btnErrmsgOutput.Enabled = False
    End Sub

    ''' <summary>
    ''' Only fills txtAmazonFile; nothing is read until a run button is pressed, and the run
    ''' handlers trim this text and treat an empty result as no file chosen.
    ''' </summary>
    Private Sub btnSelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFile.Click
        'OpenFileDialog の新しいインスタンスを生成する (デザイナから追加している場合は必要ない)
        Dim ofd As New OpenFileDialog

        ' RestoreDirectory puts the process's current directory back after the dialog closes, so
        ' browsing does not change how relative paths resolve elsewhere.
        ofd.RestoreDirectory = True

        ofd.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

        '[ファイルの種類]に表示するフィルタを設定する
        ofd.Filter = "テキストファイル(*.txt;*.csv)|*.txt;*.csv|すべてのファイル(*.*)|*.*"

        'ダイアログを表示する
        If ofd.ShowDialog() = DialogResult.OK Then
            'OKボタンがクリック(選択)されたとき、選択されたファイル名を表示する
            txtAmazonFile.Text = ofd.FileName
        End If

    End Sub

    Private Sub btnQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reads the whole file and validates each data line, writing nothing unless every line passes.
    ''' It then shows per-action totals and asks for confirmation. Only after a yes does it write
    ''' and upload the feed through Amazon_Update and then update the goods table through
    ''' Symeren_Update_Main.
    ''' </summary>
    Private Sub btnExec_Click(sender As Object, e As EventArgs) Handles btnExec.Click
        Dim sr As StreamReader = Nothing

        lstErrorList.Items.Clear()
        ' A blank box stops the run below before any file is opened.
        Dim strFile As String = txtAmazonFile.Text.Trim

        Dim intCnt As Integer = 0

        Dim strItem() As String
        Dim ShouhinInfo As ExcelFileNaiyo
        ' Starts empty; the empty array argument only supplies zero initial items.
        Dim ShouhinInfos As New List(Of ExcelFileNaiyo)(New ExcelFileNaiyo() {})
        ' Every SKU seen so far in this file, including SKUs from failed rows, so any later line
        ' repeating one is reported as a duplicate.
        Dim SKUList As New List(Of String)
        Dim blOK As Boolean

        ' While reading, only Cancel stays usable, so a second run cannot start and the form
        ' cannot be closed; each early exit below hands the buttons back.
        btnCancel.Enabled = True
        btnExec.Enabled = False
        btnExecSymeren.Enabled = False
        btnSelFile.Enabled = False
        btnTemplateOut.Enabled = False
        btnErrmsgOutput.Enabled = False
        btnQuit.Enabled = False
        chkNoQuantityChangeOK.Enabled = False

        Try
            Me.Cursor = Cursors.WaitCursor
            lblMessage.Text = ""
            txtProcCnt.Text = ""
            lblListTitle.Text = "読み込みエラーリスト"
            lstErrorList.ForeColor = Color.Red

            ' DoEvents lets the cleared labels and list repaint before the blocking file work. The
            ' same call inside the read loop is what lets a Cancel click be processed.
            Application.DoEvents()

            ' Seigousei_Check increments these counters, so they must be zeroed before the loop or
            ' a second run would add to the first run's totals.
            intUpdateJikoNum = 0
            intInsertJikoNum = 0
            intDeleteJikoNum = 0
            intUpdateFbaNum = 0
            intInsertFbaNum = 0
            intDeleteFbaNum = 0
            intHenkanToFbaNum = 0
            intHenkanToJikoNum = 0

            btnErrmsgOutput.Enabled = False

            '空のチェック

            If strFile = "" Then
                MsgBox("取込ファイル名を指定してください。", MsgBoxStyle.OkOnly, "ファイル取込")
                lblMessage.Text = ""
                btnExec.Enabled = True
                btnExecSymeren.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnQuit.Enabled = True
                chkNoQuantityChangeOK.Enabled = True
                Exit Sub
            End If

            ' The file is decoded as Shift-JIS; a file saved in another encoding will not match
            ' the Japanese header text checked below.
            sr = New StreamReader(strFile, Encoding.GetEncoding("shift-jis"))
            lblMessage.Text = "ファイル読込中"
            Application.DoEvents()

            ' An empty file makes the first ReadLine return Nothing. The exact comparison below is
            ' then False, and the Trim call after it throws into the Catch, which shows the
            ' exception text.
            Dim strValue As String = ""

            '先頭行を読み込んでファイルの形式を判定

            strValue = sr.ReadLine

            ' The header of the symeren-only file is rejected up front with its own message,
            ' before the general check.
            If strValue = "追加／修正／削除／変換" & vbTab & "SKU" & vbTab & "仕入価格" & vbTab & "価格最適化" & vbTab & "下限価格" & vbTab & "上限価格" & vbTab & "送料" & vbTab & "FBA／自己発送" Then
                ' Closed here and again in Finally; closing an already closed reader does nothing
                ' further.
                sr.Close()
                MsgBox("ファイルの形式が違います。" & vbCrLf &
                       "これは「せど楽に反映」専用のファイルです。", MsgBoxStyle.Critical, "ファイル取込")
                lblMessage.Text = ""
                btnExec.Enabled = True
                btnExecSymeren.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnQuit.Enabled = True
                chkNoQuantityChangeOK.Enabled = True
                Exit Sub
            End If

            ' The expected 18 header cells, in the column order 0 to 17 that Seigousei_Check
            ' indexes: action code, title, SKU, purchase price, selling price, condition, comment,
            ' ASIN, JAN, overseas shipping, price optimisation, quantity, low price, high price,
            ' shipping group, shipping price, handling days, FBA. Contains is used, so extra text
            ' before or after these cells on the header line still passes.
            Dim strTitle1 As String = "追加／修正／削除／変換" & vbTab & "タイトル" & vbTab & "SKU" & vbTab & "仕入価格" & vbTab & "販売価格" & vbTab & "コンディション" & vbTab & "コメント" & vbTab & "ASIN" & vbTab
            strTitle1 += "JAN" & vbTab & "海外発送" & vbTab & "価格最適化" & vbTab & "数量" & vbTab & "下限価格" & vbTab & "上限価格" & vbTab & "配送グループ" & vbTab & "送料" & vbTab & "出荷作業日数" & vbTab & "FBA／自己発送"
            ' On a wrong header the branches only choose the message, tested in this order: an
            ' Excel extension in all-lowercase or all-uppercase, a comma-separated header, a
            ' product export containing 商品ID, a header lacking the handling-days column, a header
            ' with the action column but otherwise edited, then anything else.
            If strValue.Trim.Contains(strTitle1) = False Then
                'エクセルの判定
                If strFile.EndsWith(".xls") Or
                   strFile.EndsWith(".XLS") Or
                   strFile.EndsWith(".xlsx") Or
                   strFile.EndsWith(".XLSX") Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "エクセルファイルを直接開くことはできません。" & vbCrLf &
                           "マニュアルをご覧になりファイルの変換をしてください。", MsgBoxStyle.Critical, "ファイル取込")
                    ''CSV判定
                ElseIf strValue.Trim.Contains("追加／修正／削除／変換,") = True Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "ファイルの変換はテキスト(タブ区切り)にしてください。", MsgBoxStyle.Critical, "ファイル取込")
                    '商品データ出力用ファイルの判定
                ElseIf strValue.Trim.Contains("商品ID") = True Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "全商品データ出力のファイルはそのままでは取り込めません。" & vbCrLf &
                           "エクセルファイルの取り込み用の専用ファイルに変換してください。", MsgBoxStyle.Critical, "ファイル取込")
                    '出荷作業日数チェック
                ElseIf strValue.Trim.Contains("出荷作業日数") = False Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "違うファイルを開いたか、テンプレートが最新版ではありません。", MsgBoxStyle.Critical, "ファイル取込")
                ElseIf strValue.Trim.Contains("追加／修正／削除／変換") = True Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                       "先頭行を書き換えていないか確認してください。", MsgBoxStyle.Critical, "ファイル取込")
                Else
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "違うファイルを開いたか、内容が正しくありません。", MsgBoxStyle.Critical, "ファイル取込")
                End If
                lblMessage.Text = ""
                sr.Close()
                ' Unlike the earlier exits, this path uses EnableButtonsForRetry, which also turns
                ' Cancel off.
                EnableButtonsForRetry()
                Exit Sub
            End If

            intCnt = 0
            blNG = False
            While True
                strValue = sr.ReadLine()
                If strValue Is Nothing Then Exit While
                intCnt = intCnt + 1
                ' Blank or whitespace-only lines are skipped but still counted, which keeps later
                ' line numbers in step with the file.
                If strValue.Trim = "" Then
                Else
                    ' Split at each tab, so an empty cell between two tabs becomes an empty string
                    ' and keeps its column index.
                    strItem = strValue.Split(vbTab)
                    ShouhinInfo = New ExcelFileNaiyo()
                    ' Every line is checked even after an earlier failure, so the list collects
                    ' the problems of the whole file in one pass.
                    blOK = Seigousei_Check(intCnt, strItem, ShouhinInfo)

                    ' A SKU is remembered the first time it appears, so only the second and later
                    ' lines carrying it are reported, and the check runs whether or not the row
                    ' itself passed.
                    If SKUList IsNot Nothing AndAlso SKUList.Contains(ShouhinInfo.SKU) Then
                        lstErrorList.Items.Add((intCnt + 1).ToString & "行目(" & ShouhinInfo.SKU & ")の商品のSKUは今回読み込みファイルの中の他の行と重複しています。SKUを変更してください。")
                        blOK = False
                    Else
                        SKUList.Add(ShouhinInfo.SKU)
                    End If

                    If blOK = True Then

                        ShouhinInfos.Add(ShouhinInfo)

                    Else
                        blNG = True
                    End If
                    txtProcCnt.Text = intCnt.ToString

                    Application.DoEvents()

                End If
                ' Cancel works by btnCancel_Click disabling the button. The flag is polled here
                ' after each line, so a click is seen only once the DoEvents above has run.
                ' Cancelling ends reading only, and the code after the loop still runs with the
                ' rows accepted so far.
                If btnCancel.Enabled = False Then
                    MsgBox("キャンセルされました。", MsgBoxStyle.OkOnly, "せど楽")
                    btnCancel.Enabled = False
                    btnExec.Enabled = True
                    btnSelFile.Enabled = True
                    btnTemplateOut.Enabled = True
                    btnErrmsgOutput.Enabled = True
                    btnQuit.Enabled = True
                    Exit While
                End If
            End While
            sr.Close()

            lblMessage.Text = ""
            ' One failed row blocks the whole file: nothing is uploaded or written, and the list
            ' keeps the error lines so they can be exported.
            If blNG = True Then
                Application.DoEvents()
                MsgBox("読み込んだファイルで、整合性が取れませんでした。" & vbCrLf &
                        "画面にエラーとなった商品をリストに記述してます。" & vbCrLf &
                        "リストを参考にしてファイルを修正して、再度読み込みを行ってください。", MsgBoxStyle.Critical, "ファイル取込")
                btnErrmsgOutput.Enabled = True
                EnableButtonsForRetry()
                Exit Sub
            End If

            ' From here every row has passed, and the same list is reused to show the per-action
            ' totals instead of errors.
            lblListTitle.Text = "データ取込結果リスト"
            lstErrorList.Items.Clear()
            lstErrorList.ForeColor = Color.Black
            lstErrorList.Items.Add("処理件数合計は " & ShouhinInfos.Count.ToString & " 件です。")
            lstErrorList.Items.Add("自己発送：新規商品は " & intInsertJikoNum.ToString & " 件です。")
            lstErrorList.Items.Add("自己発送：修正商品は " & intUpdateJikoNum.ToString & " 件です。")
            lstErrorList.Items.Add("自己発送：削除商品は " & intDeleteJikoNum.ToString & " 件です。")
            lstErrorList.Items.Add("FBA：新規商品は " & intInsertFbaNum.ToString & " 件です。")
            lstErrorList.Items.Add("FBA：修正商品は " & intUpdateFbaNum.ToString & " 件です。")
            lstErrorList.Items.Add("FBA：削除商品は " & intDeleteFbaNum.ToString & " 件です。")
            lstErrorList.Items.Add("FBA→自己発送：変換商品は " & intHenkanToJikoNum.ToString & " 件です。")
            lstErrorList.Items.Add("自己発送→FBA：変換商品は " & intHenkanToFbaNum.ToString & " 件です。")

            Application.DoEvents()

            '内容説明文作成
            '内容の基本部分作成
            Dim strMessageNaiyo As String = "処理件数合計は " & ShouhinInfos.Count.ToString & " 件です。" & vbCrLf & vbCrLf
            ' The confirmation text repeats the totals shown in the list; the closing question
            ' decides whether anything is written.
            strMessageNaiyo = strMessageNaiyo & "自己発送：新規商品は " & intInsertJikoNum.ToString & " 件です。" & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "自己発送：修正商品は " & intUpdateJikoNum.ToString & " 件です。" & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "自己発送：削除商品は " & intDeleteJikoNum.ToString & " 件です。" & vbCrLf & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "FBA：新規商品は " & intInsertFbaNum.ToString & " 件です。" & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "FBA：修正商品は " & intUpdateFbaNum.ToString & " 件です。" & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "FBA：削除商品は " & intDeleteFbaNum.ToString & " 件です。" & vbCrLf & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "FBA→自己発送：変換商品は " & intHenkanToJikoNum.ToString & " 件です。" & vbCrLf
            strMessageNaiyo = strMessageNaiyo & "自己発送→FBA：変換商品は " & intHenkanToFbaNum.ToString & " 件です。" & vbCrLf & vbCrLf

            ' The extra notice is added only when at least one code-2 row has FBA in its FBA
            ' column.
            If intHenkanToFbaNum > 0 Then
                strMessageNaiyo = strMessageNaiyo & "※自己発送からFBAの変換は、2017年11月以降アマゾンの制限により使えなくなる可能性があります。" & vbCrLf & vbCrLf
            End If


            strMessageNaiyo = strMessageNaiyo & "上記で間違いないでしょうか？" & vbCrLf & "【はい】を選択しますと、処理を続行します。"
            ' Answering No leaves both the feed and the goods table untouched, and the rows that
            ' were read are discarded.
            If MsgBoxResult.Yes <> MsgBox(strMessageNaiyo, MsgBoxStyle.YesNo, "確認メッセージ") Then
                MsgBox("処理を中断しました。", MsgBoxStyle.Information, "確認メッセージ")

                btnCancel.Enabled = False
                btnExec.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnErrmsgOutput.Enabled = True
                btnQuit.Enabled = True
                Exit Sub
            End If

            RaiseEvent Message("テキストファイル取込を開始しました。")             'イベントを発生

            'アマゾンテキスト更新処理
            lblMessage.Text = "アマゾン更新中"
            Application.DoEvents()
            ' The feed is written and uploaded before any goods row changes. If Amazon_Update
            ' throws, the Catch below runs and Symeren_Update_Main is never reached.
            Amazon_Update(ShouhinInfos)

            lblMessage.Text = "せど楽更新中"
            Application.DoEvents()
            ' Applies the same validated rows to the goods table, each according to its action
            ' flag.
            Symeren_Update_Main(ShouhinInfos)

            lblMessage.Text = "取込完了"
            Application.DoEvents()

            RaiseEvent Message("ファイル取込処理は完了しました。" & ShouhinInfos.Count.ToString & "件")             'イベントを発生

            MsgBox("ファイル取込処理は完了しました。", MsgBoxStyle.Information, "ファイル取込")

            ' On success only Quit is re-enabled; the other buttons stay disabled until the form
            ' is reopened.
            btnQuit.Enabled = True
        Catch ex As Exception
            EnableButtonsForRetry()
            ' The in-use test matches the Japanese text of the framework's file-sharing exception,
            ' so it applies only when exception messages are in Japanese. Any other error shows
            ' its full text, and every error is logged.
            If ex.ToString.Contains("別のプロセスで使用されているため") Then
                MsgBox("ファイルが別のソフトで使われているため読み込めません。" & vbCr & "エクセルなどで開いている場合は閉じてください。")
            Else
                MsgBox(ex.ToString)
            End If
            UtilSymeren.ErrorLog(ex.ToString, False)
            Return
        Finally
            ' Closing here covers exits through the Catch and the early returns inside the Try.
            If sr Is Nothing Then
            Else
                sr.Close()
            End If
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Validates one data line, fills EFN from it and adds a message to lstErrorList for each
    ''' problem, returning False if any check failed. The order of steps matters. The FBA column and
    ''' action code are read first because DB_Read and the per-field rules branch on them. The
    ''' ASIN/JAN step must set EFN.ProductId before DB_Read compares it with stored rows.
    ''' </summary>
    Function Seigousei_Check(number As Integer, ByVal item() As String, ByRef EFN As ExcelFileNaiyo) As Boolean
        Dim blOK As Boolean = True
        Dim rowOrigin As String = CType(False, String)
        Dim strBuf As String = ""
        rowOrigin = ""


        Dim objList As List(Of Product)
        Dim strFBA As String
        Dim strSKU999 As String

        'エラーだった時はErrorListに詳細を記述

        'アイテム数
        If item.Length < 15 Then

            ' With fewer than 15 cells the row stops at once, before any counter or EFN field is
            ' set. Rows with 15 to 17 cells pass here, and their later columns are handled as
            ' missing.
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の項目数が正しくありません。")

            Return False
        End If

        '03 FBA／自己発送

        If item.Length < 18 OrElse item(17).Trim.Length <= 0 Then
            ' The missing-FBA message is held in rowOrigin and added last, after the row's other
            ' messages.
            rowOrigin = (number + 1).ToString & "行目の商品のFBA／自己発送が未設定です。"
            blOK = False
        Else
            strFBA = item(17).Trim
            ' Half-width and full-width FBA both mean FBA; any other non-empty text makes the row
            ' non-FBA, not only a self-shipping label.
            If strFBA.Trim = "FBA" Or strFBA.Trim = "ＦＢＡ" Then
                EFN.isFBA = True
            Else
                EFN.isFBA = False
            End If
        End If

        ' The flags are cleared before the action code is parsed, so an invalid code leaves all
        ' four False.
        EFN.isUpdate = False
        EFN.isInsert = False
        EFN.isDelete = False
        EFN.isHenkan = False

        'チェック01　追加／修正／削除／変換
        '1、追加　新規追加の商品					
        '0、修正　既存商品
        '-1、削除　既存商品の削除
        '2、変換　FBA商品と自己発送商品の相互変換
        If item(0).Trim.Length <= 0 Then
            ' Valid codes are 0, -1, 1 and 2. Each sets one flag and increments one counter,
            ' chosen by the FBA column read above.
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の追加／修正／削除／変換が未設定です。")
            blOK = False
        ElseIf IsNumeric(item(0)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の追加／修正／削除／変換が数字ではありません。")
            blOK = False
        ElseIf CType(item(0), Integer) = 0 Then
            '既存商品の修正
            'FBAか自己発送か？
            If EFN.isFBA = True Then
                intUpdateFbaNum += 1
            Else
                intUpdateJikoNum += 1
            End If
            EFN.isUpdate = True
        ElseIf CType(item(0), Integer) = -1 Then
            '削除
            'FBAか自己発送か？
            If EFN.isFBA = True Then
                intDeleteFbaNum += 1
                EFN.isDelete = True
            Else
                intDeleteJikoNum += 1
                EFN.isDelete = True
            End If
        ElseIf CType(item(0), Integer) = 1 Then
            '新規追加の商品
            If EFN.isFBA = True Then
                intInsertFbaNum += 1
            Else
                intInsertJikoNum += 1
            End If
            EFN.isInsert = True
        ElseIf CType(item(0), Integer) = 2 Then
            '変換
            'FBAか自己発送か？
            If EFN.isFBA = True Then
                ' For code 2 the FBA column gives the mode the row ends up in; DB_Read requires
                ' the stored row to be in the other mode.
                intHenkanToFbaNum += 1
            Else
                intHenkanToJikoNum += 1
            End If
            EFN.isHenkan = True
        Else
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の追加／修正／削除／変換指定は、1(新規追加)、0(修正)、-1(削除)、2(変換)で指定してください。")
            blOK = False
        End If

        '02 タイトル
        If item(1).Trim.Length <= 0 Then
            ' The file's title is kept only until a product lookup succeeds, because both lookup
            ' paths overwrite EFN.Title.
            EFN.Title = ""
        Else
            EFN.Title = item(1).Trim
        End If

        '03 SKU
        If item(2).Trim.Length <= 0 Then
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品のSKUが未設定です。")
            ' strSKU999 only feeds message text. EFN.SKU is not assigned for a blank SKU, and if
            ' it is still Nothing, DB_Read returns False.
            strSKU999 = ""
            blOK = False
        Else
            EFN.SKU = item(2).Trim
            strSKU999 = item(2).Trim
        End If

        'アマゾンのテキスト修整に必要な為
        '06 ASIN
        '11 JANコード
        If item(7).Trim.Length <= 0 AndAlso item(8).Trim.Length <= 0 Then
            ' ASIN/JAN problems go into strBuf instead of the list, so at most one of them is
            ' reported, after the comment checks. A non-empty strBuf also skips the product lookup
            ' below.
            strBuf = (number + 1).ToString & "行目(" & strSKU999 & ")の商品のASINとJANの両方が未設定です。どちらか指定してください。"
            blOK = False
        Else
            ' Full-width text is narrowed first when UtilSymeren.IsZenkaku reports it, so lookups
            ' see half-width codes.
            If UtilSymeren.IsZenkaku(item(7).Trim) Then
                EFN.Text_Asin = StrConv(item(7).Trim, VbStrConv.Narrow)
            Else
                EFN.Text_Asin = item(7).Trim
            End If
            If UtilSymeren.IsZenkaku(item(8).Trim) Then
                EFN.Text_JanCode = StrConv(item(8).Trim, VbStrConv.Narrow)
            Else
                EFN.Text_JanCode = item(8).Trim
            End If
            ' Seigousei_Check_JanAsin prefers the ASIN when both codes are given and stores the
            ' resolved id in EFN.ProductId, which DB_Read and the lookup below rely on.
            If Seigousei_Check_JanAsin(EFN) = False Then
                strBuf = (number + 1).ToString & "行目(" & strSKU999 & ")の商品のASIN又はJANが有効ではありません。"
                blOK = False
            End If
        End If

        'DBにSKUがあるか確認を別のロジックに切り出し
        '実行前に今のSKUの状況を切り出し
        If DB_Read(number, EFN, False) = False Then
            blOK = False
        End If

        '12 ASIN・JAN
        If EFN.isInsert = True Or EFN.isUpdate = True Or EFN.isHenkan = True Then

            ' When the id came straight from an ASIN or ISBN, getJanToASIN did no lookup and
            ' isProduct is still False. The lookup therefore runs here to fetch ProductGroup and
            ' Title. Delete rows skip it.
            If strBuf = "" AndAlso (EFN.isProduct = False) Then

                objList = GoodsInfo.getProductsForId(EFN.ProductId)
                If objList IsNot Nothing AndAlso objList.Count > 0 Then
                    EFN.ProductGroup = objList(0).ProductGroup
                    EFN.Title = objList(0).Title
                    EFN.isProduct = True
                Else
                    strBuf = (number + 1).ToString & "行目(" & strSKU999 & ")の商品のASIN又はJANがアマゾンに存在しません。"
                    blOK = False

                End If
            End If
        End If

        '08 仕入価格
        If item(3).Trim = "" Then
            ' A blank purchase price means 0 on insert and the stored value on update or code 2.
            ' When no stored row was found, the value stays unset, but DB_Read has already failed
            ' the row then. The same blank-means-stored pattern is used for most fields below.
            If EFN.isInsert = True Then
                EFN.PurchasePrice = 0
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.PurchasePrice = CType(EFN.DB_Item.PurchasePrice, Integer)
                End If
            End If
        ElseIf IsNumeric(item(3)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の仕入価格が数字ではありません。")
            blOK = False
        Else
            ' CType rounds a fractional number instead of rejecting it, so 1200.6 becomes 1201. A
            ' number beyond the Integer range throws, which ends the whole run in the caller's
            ' Catch.
            EFN.PurchasePrice = CType(item(3), Integer)
        End If

        '04 販売価格
        If item(4).Trim = "" Then
            ' The selling price is required only on insert; a negative price fails and zero is
            ' accepted.
            If EFN.isInsert = True Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品は、新規追加なので販売価格は必須です。")
                blOK = False
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.CurrentPrice = CType(EFN.DB_Item.CurrentPrice, Integer)
                End If
            End If
        ElseIf IsNumeric(item(4)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の販売価格が数字ではありません。")
            blOK = False
        ElseIf CType(item(4), Integer) < 0 Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の販売価格が異常です。")
            blOK = False
        Else
            EFN.CurrentPrice = CType(item(4), Integer)
        End If


        '05 コンディション
        Dim intCOndition As Integer
        If item(5).Trim = "" Then
            If EFN.isInsert = True Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品は、新規追加なのでコンディションは必須です。")
                blOK = False
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.ItemCondition = CType(EFN.DB_Item.Condition, Integer)
                End If
            End If
        ElseIf IsNumeric(item(5)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品のコンディションが数字ではありません。")
            blOK = False
        Else
            intCOndition = CType(item(5), Integer)
            ' Accepted condition codes are 1 to 8, 10 and 11, so 9 and all other values fail. For
            ' update and code 2 the code must equal the stored condition, so an existing listing's
            ' condition cannot be changed through this file.
            If intCOndition = 1 OrElse intCOndition = 2 OrElse intCOndition = 3 OrElse intCOndition = 4 OrElse
                intCOndition = 5 OrElse intCOndition = 6 OrElse intCOndition = 7 OrElse intCOndition = 8 OrElse intCOndition = 10 OrElse intCOndition = 11 Then
                EFN.ItemCondition = CType(item(5), Integer)
                If EFN.isDBFind = True AndAlso (EFN.isUpdate = True Or EFN.isHenkan = True) Then
                    If EFN.DB_Item.Condition <> EFN.ItemCondition Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品はコンディションがDB内と異なっております。")
                        blOK = False
                    End If
                End If
            Else
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品のコンディションが有効ではありません。")
                blOK = False
            End If
        End If

        '06 コメント
        If item(6).Trim = "" Then
            ' For insert and delete a blank comment becomes an empty string. The 666-character
            ' limit counts the trimmed text.
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.ItemNote = EFN.DB_Item.Comment
                End If
            Else
                EFN.ItemNote = ""
            End If
        ElseIf item(6).Trim.Length > 666 Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品のコメント文字数が666文字を超えています。")
            blOK = False

        Else
            EFN.ItemNote = item(6).Trim
        End If

        ' The deferred ASIN/JAN message is added here.
        If strBuf <> "" Then
            lstErrorList.Items.Add(strBuf)
            blOK = False
        End If

        '09 海外発送
        If item(9).Trim.Length <= 0 Then
            If EFN.isInsert = True Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品は、新規追加なので海外発送は必須です。")
                blOK = False
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    ' A stored 0 is treated as unset and replaced by 11, so stored 0 gives 11 and
                    ' stored 13 gives 13. When no stored row was found, the value falls back to
                    ' 11.
                    EFN.WillShipInternationally = CType(IIf(EFN.DB_Item.OverSeaShip = 0, 11, EFN.DB_Item.OverSeaShip), Integer)
                Else
                    EFN.WillShipInternationally = 11
                End If
            End If
        ElseIf IsNumeric(item(9)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の海外発送が数字ではありません。")
            blOK = False
        Else
            Dim intOverSeaShip As Integer
            intOverSeaShip = CType(item(9), Integer)
            ' Only 11 to 14 are accepted. FBA rows that matched a stored row must use 11, while an
            ' FBA insert has no stored row, so any of 11 to 14 passes for it.
            If intOverSeaShip = 11 OrElse intOverSeaShip = 12 OrElse intOverSeaShip = 13 OrElse intOverSeaShip = 14 Then
                EFN.WillShipInternationally = CType(item(9), Integer)
                If EFN.isFBA = True Then
                    If EFN.isDBFind = True Then
                        If EFN.WillShipInternationally <> 11 Then
                            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品はFBAですので、海外発送は11を指定してください。")
                            blOK = False
                        End If
                    End If
                End If

            Else
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の海外発送が有効ではありません。")
                blOK = False
            End If
        End If

        '10 価格最適化
        If item(10).Trim.Length <= 0 Then
            If EFN.isInsert = True Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の価格最適化は必須です。")
                blOK = False
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.NotPriceChange = EFN.DB_Item.NotPriceChange
                End If
            End If
        Else
            EFN.NotPriceChange = False
            ' Only the exact text しない turns price optimisation off, and any other non-empty text
            ' turns it on. A blank cell keeps the stored setting on update or convert.
            If item(10).Trim = "しない" Then EFN.NotPriceChange = True
        End If

        '11 数量
        If item(11).Trim.Length <= 0 Then
            ' Blank quantity fails on insert and takes the stored value on update or code 2. A
            ' given number must be 0 to 999999. FBA updates must repeat the stored quantity
            ' exactly: stored 3 with file 5 fails. Code-2 rows ending as non-FBA must repeat it as
            ' well. Code-2 rows ending as FBA may differ, because their quantity is written as 0.
            If EFN.isInsert = True Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品は、新規追加なので数量は必須です。")
                blOK = False
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.Quantity = CType(EFN.DB_Item.Quantity, Integer)
                End If
            End If
        ElseIf IsNumeric(item(11)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の数量が数字ではありません。")
            blOK = False
        Else
            EFN.Quantity = CType(item(11), Integer)
            If EFN.Quantity < 0 Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の数量は０以上で指定してください。")
                blOK = False
            ElseIf EFN.Quantity >= 1000000 Then '11.23
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の数量は１００００００未満で指定してください。")
                blOK = False
            ElseIf EFN.isUpdate = True AndAlso EFN.isFBA = True Then
                If EFN.isDBFind = True Then
                    If EFN.Quantity <> EFN.DB_Item.Quantity Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の数量は既にFBA登録済ですので、数量を変更できません。")
                        blOK = False
                    End If
                End If
            ElseIf EFN.isHenkan = True Then '  1.24
                If EFN.isDBFind = True Then
                    If EFN.Quantity <> EFN.DB_Item.Quantity Then
                        If EFN.isFBA = False Then
                            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の変換ですので、数量を変更できません。")
                            blOK = False
                        End If
                    End If
                End If
            End If
        End If

        '12 下限価格
        If item(12).Trim = "" Then
            ' Blank low and high prices stay unset on insert and take the stored values on update
            ' or code 2; no check compares low with high.
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.LowPrice = CType(EFN.DB_Item.LowPrice, Integer)
                End If
            End If
        ElseIf IsNumeric(item(12)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の下限価格が数字ではありません。")
            blOK = False
        Else
            EFN.LowPrice = CType(item(12), Integer)
        End If

        '13 上限価格
        If item(13).Trim = "" Then
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                If EFN.isDBFind = True Then
                    EFN.HighPrice = CType(EFN.DB_Item.HighPrice, Integer)
                End If
            End If
        ElseIf IsNumeric(item(13)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の上限価格が数字ではありません。")
            blOK = False
        Else
            EFN.HighPrice = CType(item(13), Integer)
        End If

        '14 配送グループ
        If item.Length < 15 Then
            ' Columns 14 to 16 are optional: a missing or blank cell gives an empty group, a
            ' shipping price of -1 or a handling time of 0.
            EFN.ShipGroup = ""
        ElseIf item(14).Trim = "" Then
            EFN.ShipGroup = ""
        Else
            EFN.ShipGroup = item(14).Trim
        End If

        '15 送料
        If item.Length < 16 Then
            ' -1 marks the shipping price as not given. Symeren_Update_Update then leaves the
            ' stored ShippingPrice entry alone, while 0 removes it and a positive value sets it. A
            ' blank cell on insert leaves the field at its initial value.
            EFN.ShippingPrice = -1
        ElseIf item(15).Trim = "" Then
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                EFN.ShippingPrice = -1
            End If
            '２、送料が未指定で修正指定や変換の時⇒未指定にする
        ElseIf IsNumeric(item(15)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の送料が数字ではありません。")
            blOK = False
        Else
            EFN.ShippingPrice = CType(item(15), Integer)
            '１、送料が指定されている時⇒送料を更新
            '２、送料が未指定で新規追加の時⇒未指定
        End If

        '19 出荷作業日数
        If item.Length < 17 Then
            ' 0 means not given, and Amazon_Update writes an empty handling-time cell for it.
            EFN.HandlingTime = 0
        ElseIf item(16).Trim = "" Then
            EFN.HandlingTime = 0
        ElseIf IsNumeric(item(16)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の出荷作業日数が数字ではありません。")
            blOK = False
        Else
            EFN.HandlingTime = CType(item(16), Integer)
        End If

        If rowOrigin = "" Then
        Else
            lstErrorList.Items.Add(rowOrigin)
            blOK = False
        End If

        Return blOK
    End Function


    ''' <summary>
    ''' Looks up the stored goods rows for EFN.SKU and picks the one this file row acts on,
    ''' reporting why when it cannot. It first filters and merges the rows into GoodsInfoList
    ''' according to the action and the chkNoQuantityChangeOK box. It then requires a row count that
    ''' fits the action, plus a matching product id and FBA mode. NoProductIdCheck True lets an
    ''' update match on FBA mode alone.
    ''' </summary>
    Public Function DB_Read(number As Integer, ByRef EFN As ExcelFileNaiyo, NoProductIdCheck As Boolean) As Boolean
        Dim blOK As Boolean = True

        ' A row whose SKU was never set returns False without a message, because the caller has
        ' already reported the blank SKU.
        If EFN.SKU Is Nothing Then
            Return False
        ElseIf EFN.SKU.Trim.Length < 0 Then
            Return False
        End If

        Dim GoodsInfoListBysku As List(Of Goods)
        GoodsInfoListBysku = DataBase.dbGoods.getGoodsListBySKU(EFN.SKU)

        Dim GoodsInfoList As New List(Of Goods)
        ' Rows with stock are always collected. Rows with zero stock are kept only for delete, or
        ' for update when chkNoQuantityChangeOK is checked. Without the box a sold-out row is
        ' never collected for insert, update or code 2.
        For Each GoodsInfo As Goods In GoodsInfoListBysku
            'まず在庫があるかの確認　削除の時は在庫はいらない
            If GoodsInfo.Quantity > 0 Then
                'ただしアップデートの時　在庫０で在庫との許可が出ている時は例外
                Dim DataInsert As Boolean = False
                Dim index As Integer = 0
                ' With the box checked on update, a stocked row takes the place of a zero-stock
                ' entry for the same SKU that was collected earlier, so stock wins over a sold-out
                ' row.
                If EFN.isUpdate = True And chkNoQuantityChangeOK.Checked = True Then
                    For Each Good As Goods In GoodsInfoList
                        '在庫を持っているか確認する
                        If Good.SKU = GoodsInfo.SKU AndAlso Good.Quantity = 0 Then
                            'あれば入れ替える
                            GoodsInfoList(index) = GoodsInfo
                            DataInsert = True
                            Exit For
                        End If
                        index += 1
                    Next
                End If
                If DataInsert = True Then
                    Continue For
                End If
                GoodsInfoList.Add(GoodsInfo)
            Else
                '在庫がない時　削除だったら入れる
                If EFN.isDelete = True Then
                    GoodsInfoList.Add(GoodsInfo)
                ElseIf EFN.isUpdate = True AndAlso EFN.isFBA = True AndAlso chkNoQuantityChangeOK.Checked = True Then

                    ' For zero-stock rows on update, only the newest is kept: an entry with a
                    ' smaller GoodsID is replaced, and the row is dropped if a same-SKU row with
                    ' stock is already collected. In query order, id 5 (qty 0) then id 9 (qty 0)
                    ' gives [9]. A later id 12 with stock then replaces it through the stocked
                    ' branch, giving [12].
                    Dim DataInsert As Boolean = False
                    Dim index As Integer = 0
                    For Each Good As Goods In GoodsInfoList
                        '在庫を持っているか確認する

                        '既存のものより新しいもの(IDが大きいもの)があればそれに切り替える
                        If Good.SKU = GoodsInfo.SKU AndAlso Good.Quantity = 0 AndAlso Good.GoodsID < GoodsInfo.GoodsID Then
                            'あればIDが小さい（古い）ものがあればいれかえる
                            GoodsInfoList(index) = GoodsInfo
                            DataInsert = True
                        End If
                        If Good.SKU = GoodsInfo.SKU AndAlso Good.Quantity > 0 Then
                            DataInsert = True
                        End If
                        index += 1
                    Next
                    If DataInsert = False Then
                        GoodsInfoList.Add(GoodsInfo)
                    End If
                ElseIf EFN.isUpdate = True AndAlso EFN.isFBA = False AndAlso chkNoQuantityChangeOK.Checked = True Then

                    ' Same merging as the FBA branch above, applied to non-FBA rows.
                    Dim DataInsert As Boolean = False
                    Dim index As Integer = 0
                    For Each Good As Goods In GoodsInfoList
                        '在庫を持っているか確認する

                        '既存のものより新しいもの(IDが大きいもの)があればそれに切り替える
                        If Good.SKU = GoodsInfo.SKU AndAlso Good.Quantity = 0 AndAlso Good.GoodsID < GoodsInfo.GoodsID Then
                            'あればIDが小さい（古い）ものがあればいれかえる
                            GoodsInfoList(index) = GoodsInfo
                            DataInsert = True
                        End If
                        If Good.SKU = GoodsInfo.SKU AndAlso Good.Quantity > 0 Then
                            DataInsert = True
                        End If
                        index += 1
                    Next
                    If DataInsert = False Then
                        GoodsInfoList.Add(GoodsInfo)
                    End If
                End If
            End If
        Next

        ' Insert must find nothing collected. Zero-stock rows are not collected for insert, so
        ' only a same-SKU listing with stock blocks it.
        If EFN.isInsert = True Then     'isInsert=True
            'DB に入っていてはダメ
            If GoodsInfoList.Count = 0 Then
            ElseIf GoodsInfoList.Count >= 1 Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、追加指定ですが既に同一SKUで出品中です。ご確認ください。")
                blOK = False
            End If
        ElseIf EFN.isUpdate = True Then
            'DBに入っていないとダメ
            If GoodsInfoList.Count = 0 Then
                ' Update needs exactly one collected row; two or more rows for one SKU are
                ' rejected instead of one being picked.
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、修正指定ですが出品数1以上の対象SKUの商品が存在しません。ご確認ください。")
                blOK = False
            ElseIf GoodsInfoList.Count > 1 Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、修正指定ですが既に同一SKUで複数出品中です。ご確認ください。")
                blOK = False
            ElseIf GoodsInfoList.Count = 1 Then
                ' A match needs the same ProductId and FBA mode. When NoProductIdCheck is True,
                ' the FBA mode alone is enough. Each kind of mismatch adds its own message.
                If EFN.ProductId = GoodsInfoList(0).ProductId And EFN.isFBA = GoodsInfoList(0).isFBA Then
                    EFN.isDBFind = True
                    EFN.DB_Item = GoodsInfoList(0)
                    EFN.GoodsID = GoodsInfoList(0).GoodsID
                ElseIf NoProductIdCheck = True And EFN.isFBA = GoodsInfoList(0).isFBA Then
                    EFN.isDBFind = True
                    EFN.DB_Item = GoodsInfoList(0)
                    EFN.GoodsID = GoodsInfoList(0).GoodsID
                Else
                    If EFN.ProductId <> GoodsInfoList(0).ProductId Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、修正指定で同一SKUが存在しましたが、ASINまたはJANが異なっております。ご確認ください。")
                    End If
                    If EFN.isFBA <> GoodsInfoList(0).isFBA Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、修正指定で同一SKUが存在しましたが、FBA／自己発送が異なっております。ご確認ください。")
                    End If
                    blOK = False
                End If
            End If
        ElseIf EFN.isDelete = True Then
            'DBに入っていないとダメ
            If GoodsInfoList.Count = 0 Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、削除指定ですが対象商品が存在しません。ご確認ください。")
                blOK = False
            ElseIf GoodsInfoList.Count > 1 Then
                ' noneInStock stays True only if no collected row has stock, and then the first
                ' row matching product and FBA mode is taken. If any row has stock, every stocked
                ' row must match, and the last matching one wins.
                Dim noneInStock As Boolean = True
                For Each GoodsInfo As Goods In GoodsInfoList
                    If GoodsInfo.Quantity > 0 Then
                        '削除のものが一つだけの時は在庫０個でも許容する
                        noneInStock = False
                        If EFN.ProductId = GoodsInfo.ProductId And EFN.isFBA = GoodsInfo.isFBA Then
                            EFN.isDBFind = True
                            EFN.DB_Item = GoodsInfo
                            EFN.GoodsID = GoodsInfo.GoodsID
                        Else
                            If EFN.ProductId <> GoodsInfo.ProductId Then
                                lstErrorList.Items.Add((number + 1).ToString & "行目の商品は、削除指定で同一SKUが存在しましたが、ASINまたはJANが異なっております。ご確認ください。")
                            End If
                            If EFN.isFBA <> GoodsInfo.isFBA Then
                                lstErrorList.Items.Add((number + 1).ToString & "行目の商品は、削除指定で同一SKUが存在しましたが、FBA／自己発送が異なっております。ご確認ください。")
                            End If
                            blOK = False
                        End If
                    End If
                Next
                ' When no row has stock and none matches, the row fails.
                If blOK = True Then
                    If noneInStock = True Then
                        For Each GoodsInfo As Goods In GoodsInfoList
                            If EFN.ProductId = GoodsInfo.ProductId And EFN.isFBA = GoodsInfo.isFBA Then
                                EFN.isDBFind = True
                                EFN.DB_Item = GoodsInfo
                                EFN.GoodsID = GoodsInfo.GoodsID
                                Exit For
                            End If
                        Next
                        If EFN.isDBFind = False Then
                            lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、削除指定ですが対象商品が存在しません。ご確認ください。")
                            blOK = False
                        End If
                    End If
                End If
            ElseIf GoodsInfoList.Count = 1 Then
                ' With a single collected row, delete matches the same way update does, but
                ' without the NoProductIdCheck shortcut.
                Dim GoodsInfo As Goods = GoodsInfoList(0)
                If EFN.ProductId = GoodsInfo.ProductId And EFN.isFBA = GoodsInfo.isFBA Then
                    EFN.isDBFind = True
                    EFN.DB_Item = GoodsInfo
                    EFN.GoodsID = GoodsInfo.GoodsID
                Else
                    If EFN.ProductId <> GoodsInfo.ProductId Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、削除指定で同一SKUが存在しましたが、ASINまたはJANが異なっております。ご確認ください。")
                    End If
                    If EFN.isFBA <> GoodsInfo.isFBA Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、削除指定で同一SKUが存在しましたが、FBA／自己発送が異なっております。ご確認ください。")
                    End If
                    blOK = False
                End If
            End If
        Else     ' or EFN.isHenkan = True
            'DBに入っていないとダメ
            If GoodsInfoList.Count = 0 Then
                ' The final branch handles code 2, and also rows whose action code was invalid,
                ' since no flag is set for them. It needs exactly one collected row with the same
                ' ProductId and the opposite FBA mode to the file row.
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、変換指定ですが出品数1以上の対象SKUの商品が存在しません。ご確認ください。")
                blOK = False
            ElseIf GoodsInfoList.Count > 1 Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、変換指定ですが同一SKUで複数の商品が見つかりました。ご確認ください。")
                blOK = False
            ElseIf GoodsInfoList.Count = 1 Then
                Dim GoodsInfo As Goods = GoodsInfoList(0)
                If EFN.ProductId = GoodsInfo.ProductId And EFN.isFBA <> GoodsInfo.isFBA Then
                    EFN.isDBFind = True
                    EFN.DB_Item = GoodsInfo
                    EFN.GoodsID = GoodsInfo.GoodsID
                Else
                    If EFN.ProductId <> GoodsInfo.ProductId Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、変換指定で同一SKUが存在しましたが、ASINまたはJANが異なっております。ご確認ください。")
                    End If
                    If EFN.isFBA = GoodsInfo.isFBA Then
                        lstErrorList.Items.Add((number + 1).ToString & "行目(" & EFN.SKU & ")の商品は、変換指定で同一SKUが存在しましたが、FBA／自己発送の変更はありません。ご確認ください。")
                    End If
                    blOK = False
                End If
            End If
        End If

        Return blOK
    End Function

    ''' <summary>
    ''' Picks the code to resolve, with the ASIN taking precedence over the JAN, and asks
    ''' getJanToASIN for a product id. An ASIN shorter than 10 characters is left-padded with zeros
    ''' first, so 123456789 becomes 0123456789, and the padded value stays in EFN.Text_Asin. A
    ''' non-empty result becomes EFN.ProductId with ProductIdType 1; an empty result fails the row.
    ''' </summary>
    Public Function Seigousei_Check_JanAsin(ByRef EFN As ExcelFileNaiyo) As Boolean
        Dim AsinCode As String
        Dim CheckCode As String = ""
        If EFN.Text_JanCode <> "" Then CheckCode = EFN.Text_JanCode
        If EFN.Text_Asin <> "" Then
            EFN.Text_Asin = EFN.Text_Asin.PadLeft(10, "0"c)
            CheckCode = EFN.Text_Asin
        End If
        AsinCode = getJanToASIN(CheckCode, EFN)
        If AsinCode = "" Then
            Return False
        Else
            EFN.ProductId = AsinCode
            EFN.ProductIdType = 1
            Return True
        End If
    End Function

    ''' <summary>
    ''' Turns a JAN, ISBN or ASIN into the product id sent in the feed, after removing half-width
    ''' and full-width hyphens. A code not handled by the two fixed forms below is looked up with
    ''' GoodsInfo.getProductsForId, which also fills ProductGroup and Title. If isProduct is already
    ''' True, the stored ProductId is returned without a lookup.
    ''' </summary>
    Public Function getJanToASIN(ByVal code As String, ByRef EFN As ExcelFileNaiyo) As String
        code = code.Replace("-", "")
        code = code.Replace("－", "")

        ' The pattern is unanchored, but together with the length-10 test it accepts only codes
        ' made entirely of capital letters and digits; lowercase letters send the code to the
        ' lookup branch.
        Dim rep As New System.Text.RegularExpressions.Regex("[A-Z0-9]{10}")

        ' Only 13 digits starting 9784 take this path. The nine characters from position 4, with
        ' the last digit dropped, go to UtilSymeren.ConvISBN, so 9784123456786 passes 412345678.
        ' Other 13-digit codes go to the lookup.
        If code.Trim.Length = 13 AndAlso IsNumeric(code.Trim) = True AndAlso code.StartsWith("9784") = True Then
            Return UtilSymeren.ConvISBN(Mid(code, 4, 9))
        ElseIf code.Trim.Length = 10 And rep.IsMatch(code) = True Then
            Return code
        ElseIf EFN.isProduct = False Then
            Dim objList As List(Of Product)
            objList = GoodsInfo.getProductsForId(code)
            If objList IsNot Nothing AndAlso objList.Count > 0 Then
                EFN.ProductGroup = objList(0).ProductGroup
                EFN.Title = objList(0).Title
                EFN.isProduct = True
                Return objList(0).ASIN
            Else
                Return ""
            End If
        Else
            Return EFN.ProductId
        End If
    End Function

    ''' <summary>
    ''' Writes every validated row to a tab-separated loader file in UtilSymeren.SymerenFolder using
    ''' code page 932, hands it to an upload call and then backs it up. The header fixes the column
    ''' set: merchant-shipping-group-name appears only when Parameters.ShipGroup is set, and 23
    ''' battery and hazard columns only when Parameters.DangerousFeed is on. Each data row must
    ''' write a cell for exactly the same columns, so header and row blocks have to change together.
    ''' </summary>
    Public Sub Amazon_Update(ByVal EFNList As List(Of ExcelFileNaiyo))
        ' Every row sends 1 as the minimum allowed price; the maximum sent is never below 1000000.
        Dim dblOpePrice As String = "1"
        Dim dblOpeHighPrice As String = "1000000"
        Dim blShipGroupFlg As Boolean = False
        Dim blDangerousFlg As Boolean = Parameters.DangerousFeed
        Dim SupplierDeclaredDGHZRegulation As String = Parameters.SupplierDeclaredDGHZRegulation

        'アップロード用ファイルのパス
        Dim backupPath As String
        backupPath = UtilSymeren.SymerenFolder & "\ExcelUpload.txt"

        ' False overwrites the previous file, which is written in full before the upload starts.
        Dim sw_amazon As New StreamWriter(backupPath, False, Encoding.GetEncoding(932))

        'ファイルへの書き込み
        'ヘッダー情報（一回のみ）
        sw_amazon.Write("sku" & vbTab)
        sw_amazon.Write("product-id" & vbTab)
        sw_amazon.Write("product-id-type" & vbTab)
        sw_amazon.Write("price" & vbTab)
        sw_amazon.Write("minimum-seller-allowed-price" & vbTab)
        sw_amazon.Write("maximum-seller-allowed-price" & vbTab)
        sw_amazon.Write("item-condition" & vbTab)
        sw_amazon.Write("quantity" & vbTab)
        sw_amazon.Write("add-delete" & vbTab)
        sw_amazon.Write("will-ship-internationally" & vbTab)
        sw_amazon.Write("item-note" & vbTab)
        ' Rows write the group cell under the same flag, which keeps the columns aligned.
        If Parameters.ShipGroup <> "" Then
            sw_amazon.Write("merchant-shipping-group-name" & vbTab)
            blShipGroupFlg = True
        End If
        sw_amazon.Write("handling-time" & vbTab)
        sw_amazon.Write("fulfillment-center-id")

        If blDangerousFlg = True Then
            sw_amazon.Write(vbTab & "batteries_required")
            sw_amazon.Write(vbTab & "are_batteries_included")
            sw_amazon.Write(vbTab & "battery_cell_composition")
            sw_amazon.Write(vbTab & "battery_type")
            sw_amazon.Write(vbTab & "number_of_batteries")
            sw_amazon.Write(vbTab & "battery_weight")
            sw_amazon.Write(vbTab & "number_of_lithium_ion_cells")
            sw_amazon.Write(vbTab & "number_of_lithium_metal_cells")
            sw_amazon.Write(vbTab & "lithium_battery_packaging")
            sw_amazon.Write(vbTab & "lithium_battery_energy_content")
            sw_amazon.Write(vbTab & "lithium_battery_weight")
            sw_amazon.Write(vbTab & "supplier_declared_dg_hz_regulation1")
            sw_amazon.Write(vbTab & "hazmat_united_nations_regulatory_id")
            sw_amazon.Write(vbTab & "safety_data_sheet_url")
            sw_amazon.Write(vbTab & "item_weight")
            sw_amazon.Write(vbTab & "item_volume")
            sw_amazon.Write(vbTab & "flash_point")
            sw_amazon.Write(vbTab & "ghs_classification_class1")
            sw_amazon.Write(vbTab & "item_weight_unit_of_measure")
            sw_amazon.Write(vbTab & "item_volume_unit_of_measure")
            sw_amazon.Write(vbTab & "lithium_battery_energy_content_unit_of_measure")
            sw_amazon.Write(vbTab & "lithium_battery_weight_unit_of_measure")
            sw_amazon.Write(vbTab & "battery_weight_unit_of_measure")
        End If


        sw_amazon.Write(vbCrLf)

        'レコード数分だけループする
        Dim ShouhinInfo As ExcelFileNaiyo
        For Each ShouhinInfo In EFNList
            With ShouhinInfo
                'アマゾンテキスト更新部分
                sw_amazon.Write(.SKU.Trim & vbTab)
                sw_amazon.Write(.ProductId.Trim & vbTab)
                ' Rows that passed validation always carry ProductIdType 1, set by
                ' Seigousei_Check_JanAsin.
                sw_amazon.Write(.ProductIdType.ToString & vbTab)
                sw_amazon.Write(.CurrentPrice.ToString & vbTab)
                sw_amazon.Write(dblOpePrice & vbTab)
                ' HighPrice up to 1000000 is sent as 1000000 and a larger value as itself, so 5000
                ' gives 1000000 and 2000000 gives 2000000.
                If .HighPrice <= 1000000 Then
                    sw_amazon.Write(dblOpeHighPrice & vbTab)
                Else
                    sw_amazon.Write(.HighPrice & vbTab)
                End If
                sw_amazon.Write(.ItemCondition.ToString & vbTab)
                ' FBA rows leave quantity empty. Deletes put x in add-delete, and non-FBA deletes
                ' also send quantity 0.
                If ShouhinInfo.isFBA = True Then
                    '数量
                    sw_amazon.Write(vbTab)
                    '在庫処分
                    If .isDelete = True Then
                        sw_amazon.Write("x" & vbTab)
                    Else
                        sw_amazon.Write(vbTab)
                    End If
                Else
                    If .isDelete = True Then
                        '数量
                        sw_amazon.Write("0" & vbTab)
                        '在庫処分
                        sw_amazon.Write("x" & vbTab)
                    Else
                        '数量
                        sw_amazon.Write(.Quantity.ToString & vbTab)
                        '在庫処分
                        sw_amazon.Write(vbTab)
                    End If
                End If
                sw_amazon.Write(.WillShipInternationally.ToString & vbTab)
                sw_amazon.Write(.ItemNote.Trim & vbTab)
                If blShipGroupFlg = True Then
                    ' 配送グループ
                    sw_amazon.Write(.ShipGroup & vbTab)
                End If
                '出荷作業日数
                If .HandlingTime = 0 Then
                    sw_amazon.Write(vbTab)
                Else
                    sw_amazon.Write(.HandlingTime.ToString & vbTab)
                End If
                ' AMAZON_JP goes into fulfillment-center-id for FBA rows; non-FBA rows leave this
                ' last base column empty.
                If .isFBA = True Then
                    sw_amazon.Write("AMAZON_JP")
                Else
                    sw_amazon.Write("")
                End If

                '危険物情報
                If blDangerousFlg = True Then
                    If .isFBA = True Then
                        sw_amazon.Write(vbTab & "false")
                        sw_amazon.Write(vbTab & "false")
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab & SupplierDeclaredDGHZRegulation)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                    Else
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                        sw_amazon.Write(vbTab)
                    End If
                End If
                sw_amazon.Write(vbCrLf)
            End With
        Next

        'ファイルのクローズ
        sw_amazon.Close()

        ' The file goes through one of two upload calls, chosen by UtilSymeren.SpApiOAuthFlag,
        ' each with its own spelling of the feed type.
        If UtilSymeren.SpApiOAuthFlag = True Then
            UtilAzure.ExcuteFileUploadSpApi(backupPath, "POST_FLAT_FILE_INVLOADER_DATA")
        Else
            UtilAzure.ExcuteFileUploadWmsApi(backupPath, "_POST_FLAT_FILE_INVLOADER_DATA_")
        End If

        ' Runs after the upload. If the upload throws, no backup is made and the caller never
        ' reaches the goods-table update.
        UtilSymeren.FileBackup("ExcelUpload.txt", "", False, "ExcelUpload_Log")

    End Sub


    ''' <summary>
    ''' Applies each validated row to the goods table in list order, choosing the helper by action
    ''' flag, and shows progress. Every row gets the current time as ExhibitDate, except code-2
    ''' rows, which keep the stored listing's date. Code-2 rows ending as FBA get quantity 0, then
    ''' Symeren_Update_Insert, then Symeren_Update_Delete. Code-2 rows ending as non-FBA get
    ''' Symeren_Update_Insert, then Symeren_Henkan_Update on the stored row.
    ''' </summary>
    Public Sub Symeren_Update_Main(ByVal EFNList As List(Of ExcelFileNaiyo))
        Dim EFN As ExcelFileNaiyo
        Dim processingCount As Integer = 0

        '1件ずつ処理
        For Each EFN In EFNList
            With EFN
                .ExhibitDate = Now
                If .isUpdate = True Then
                    Symeren_Update_Update(EFN)
                ElseIf .isDelete = True Then
                    Symeren_Update_Delete(EFN)
                ElseIf .isInsert = True Then
                    ' FBA inserts are stored with quantity 0, whatever the file said.
                    If EFN.isFBA = True Then
                        'FBAの時は在庫は常に0で追加
                        EFN.Quantity = 0
                    End If
                    Symeren_Update_Insert(EFN)
                Else
                    '商品変換（新規に追加して、元を削除する）
                    .ExhibitDate = .DB_Item.ExhibitDate
                    If .isFBA = True Then
                        '自己発送から
                        EFN.Quantity = 0
                        Symeren_Update_Insert(EFN)
                        Symeren_Update_Delete(EFN)
                    Else
                        'FBAから
                        Symeren_Update_Insert(EFN)
                        Symeren_Henkan_Update(EFN)
                    End If
                End If
            End With
            processingCount += 1
            ' Shows done/total, for example 3/10 after the third of ten rows.
            txtProcCnt.Text = CType(processingCount, String) & "/" & EFNList.Count
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Rewrites the stored row chosen by DB_Read with the file row's prices, condition, comment,
    ''' product id, quantity and price limits, doubling apostrophes in text values before they enter
    ''' the SQL string. Yobi starts from the stored row's getYobi("ALL") and then adds Category and,
    ''' when given, ShipGroup. A ShippingPrice above 0 is added, exactly 0 is removed, and -1 leaves
    ''' the stored entry as it was.
    ''' </summary>
    Public Sub Symeren_Update_Update(EFN As ExcelFileNaiyo)
        '初期処理
        Dim strNotes As String
        Dim strSKU As String
        Dim sqlUpdate As String

        With EFN
            'アポストロフィ二つに置き換える
            strNotes = Replace(.ItemNote, "'", "''")
            strSKU = Replace(.SKU, "'", "''")

            Dim AddGoodsInfo As New Goods
            '既存の予備情報を取り込む
            AddGoodsInfo.Yobi = EFN.DB_Item.getYobi("ALL")

            '出品中の商品の更新
            sqlUpdate = "Update goods Set [Product-id] = '" & Replace(.ProductId, "'", "''") & "'"
            sqlUpdate += ",[CurrentPrice] = " & .CurrentPrice
            ' The Boolean is concatenated as its text form, True or False.
            sqlUpdate += ",[NotPriceChange] = " & .NotPriceChange
            sqlUpdate += ",[Item-condition] = " & .ItemCondition
            sqlUpdate += ",[Item-note] = '" & strNotes & "'"
            sqlUpdate += ",[PurchasePrice] = " & .PurchasePrice.ToString
            sqlUpdate += ",[Will-Ship-Internationally] = " & .WillShipInternationally.ToString
            sqlUpdate += ",[Product-id-type] = " & .ProductIdType
            sqlUpdate += ",[Quantity] = " & .Quantity
            sqlUpdate += ",[HighPrice] = " & .HighPrice
            sqlUpdate += ",[LowPrice] = " & .LowPrice
            ' Media is set for FBA rows only; DB_Read matched a stored row in the same FBA mode.
            If .isFBA = True Then
                sqlUpdate += ",[Media] = 'FBA'"
            End If

            '追加情報が複数ある時は内容に応じてここで追記する
            AddGoodsInfo.addYobi("Category", .ProductGroup)
            '配送グループ
            If .ShipGroup <> "" Then
                AddGoodsInfo.addYobi("ShipGroup", .ShipGroup)
            End If
            '送料
            If (.ShippingPrice > 0) Then
                AddGoodsInfo.addYobi("ShippingPrice", CType(.ShippingPrice, String))
            ElseIf .ShippingPrice = 0 Then
                AddGoodsInfo.delYobi("ShippingPrice")
            End If

            sqlUpdate += ",[Yobi] = '" & Replace(AddGoodsInfo.Yobi, "'", "''") & "'"


            ' GoodsID comes from DB_Read, so the statement changes exactly the row that validation
            ' matched.
            sqlUpdate += " Where [GoodsId] = " & .GoodsID
            UtilSymeren.WriteDB(sqlUpdate)
        End With
    End Sub

    ''' <summary>
    ''' Adds a new goods row from the file row. ExhibitPrice is set equal to the selling price,
    ''' Media is FBA or empty, and Yobi holds Category and, when given, ShipGroup. The shipping
    ''' price is not written on insert. Text values have their apostrophes doubled before
    ''' concatenation.
    ''' </summary>
    Public Sub Symeren_Update_Insert(EFN As ExcelFileNaiyo)

        '初期処理
        Dim strNotes As String
        Dim strSKU As String
        Dim strTitle As String
        Dim sqlUpdate As String
        With EFN
            'アポストロフィ二つに置き換える
            strNotes = Replace(.ItemNote, "'", "''")
            strSKU = Replace(.SKU, "'", "''")
            strTitle = .Title
            'タイトル長さオーバーチェック 11.30
            If strTitle.Length > 100 Then
                ' The title is cut at 100 characters before apostrophes are doubled.
                strTitle = strTitle.Substring(0, 100)
            End If
            strTitle = Replace(strTitle, "'", "''")

            Dim GoodsInfo As New Goods
            '追加情報が複数ある時は内容に応じてここで追記する
            GoodsInfo.addYobi("Category", .ProductGroup)
            '配送グループ
            If .ShipGroup <> "" Then
                GoodsInfo.addYobi("ShipGroup", .ShipGroup)
            End If

            sqlUpdate = "Insert Into goods ([Title],[SKU],[ExhibitDate],"
            sqlUpdate += "[PurchasePrice],[CurrentPrice],[ExhibitPrice],"
            sqlUpdate += "[Item-condition],[Item-note],[Product-id],[Will-Ship-Internationally],"
            sqlUpdate += "[Product-id-type],[NotPriceChange],"
            sqlUpdate += "[Quantity],[LowPrice],[HighPrice],[Media],[Yobi])"
            ' ExhibitDate is the current time for inserts and the stored date for code-2 rows, set
            ' by Symeren_Update_Main, and it is stored as yyyy/MM/dd text.
            sqlUpdate += " Values ('" & strTitle & "','" & strSKU & "','" & Format(.ExhibitDate, "yyyy/MM/dd") & "',"
            sqlUpdate += .PurchasePrice & "," & .CurrentPrice & "," & .CurrentPrice & ","
            sqlUpdate += .ItemCondition.ToString & ",'" & strNotes & "','" & Replace(.ProductId, "'", "''") & "'," & .WillShipInternationally.ToString & ","
            sqlUpdate += .ProductIdType.ToString & "," & .NotPriceChange.ToString & ","
            sqlUpdate += .Quantity & "," & .LowPrice & "," & .HighPrice & ","
            If .isFBA = True Then
                sqlUpdate = sqlUpdate & "'FBA','"
            Else
                sqlUpdate = sqlUpdate & "'','"
            End If
            sqlUpdate = sqlUpdate & Replace(GoodsInfo.Yobi, "'", "''") & "')"
            UtilSymeren.WriteDB(sqlUpdate)
        End With
    End Sub

    ''' <summary>
    ''' Deletes by product id, SKU and FBA mode rather than by GoodsID, so every stored row matching
    ''' all three is removed, sold-out rows included. Non-FBA rows are those whose Media is empty or
    ''' null.
    ''' </summary>
    Public Sub Symeren_Update_Delete(EFN As ExcelFileNaiyo)
        Dim strSQL As String
        If EFN.isFBA Then
            'FBAの時、FBAの削除で検索
            strSQL = "Delete * From goods Where Media = 'FBA' AND [Product-id]='" & Replace(EFN.ProductId, "'", "''") & "' AND SKU='" & Replace(EFN.SKU, "'", "''") & "'"
        Else
            'FBA以外はFBA以外で検索
            strSQL = "Delete * From goods Where (Media = '' OR Media is null) AND [Product-id]='" & Replace(EFN.ProductId, "'", "''") & "' AND SKU='" & Replace(EFN.SKU, "'", "''") & "'"
        End If
        UtilSymeren.WriteDB(strSQL)
    End Sub

    ''' <summary>
    ''' Sets quantity 0 on the stored row chosen by DB_Read and writes a Yobi built on a new Goods
    ''' with only the Category entry added, rather than starting from the stored row's getYobi.
    ''' </summary>
    Public Sub Symeren_Henkan_Update(EFN As ExcelFileNaiyo)
        Dim db = New Goods
        db.addYobi("Category", EFN.ProductGroup)
        UtilSymeren.WriteDB("Update goods Set [Quantity] = 0" &
                            ",[Yobi] = '" & Replace(db.Yobi, "'", "''") & "'" &
                            " Where [GoodsId] = " & EFN.DB_Item.GoodsID)

    End Sub

    ''' <summary>
    ''' Copies ExcelUpload_Template.xls from UtilSymeren.SymerenFolder to the desktop, overwriting
    ''' an existing copy without asking. A missing source throws ApplicationException, which the
    ''' Catch shows and logs like any other error.
    ''' </summary>
    Private Sub btnTemplateOut_Click(sender As Object, e As EventArgs) Handles btnTemplateOut.Click
        Try


            If MsgBoxResult.Yes = MsgBox("デスクトップにテンプレートファイルを出力しますか？", MsgBoxStyle.YesNo, "確認メッセージ") Then
                Dim FileName As String = "ExcelUpload_Template.xls"

                If My.Computer.FileSystem.FileExists(UtilSymeren.SymerenFolder & "\" & FileName) = False Then
                    Throw New ApplicationException("オリジナルテンプレートファイルが存在しません。")
                End If

                'デスクトップのパスを取得
                Dim dpath As String =
    Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

                File.Copy(UtilSymeren.SymerenFolder & "\" & "ExcelUpload_Template.xls", dpath & "\" & FileName, True)

                MsgBox("デスクトップに、" & vbCrLf & FileName & vbCrLf & "というファイル名でテンプレートファイル出力しました。", MsgBoxStyle.OkOnly, "ファイル取込")
            End If
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' After a confirmation and, if needed, an overwrite prompt, writes each list line in order to
    ''' ExcelUpload_ErrorList.txt on the desktop using code page 932. It writes whatever the list
    ''' holds at that moment, whether error lines or totals.
    ''' </summary>
    Private Sub btnErrmsgOutput_Click(sender As Object, e As EventArgs) Handles btnErrmsgOutput.Click
        Me.Cursor = Cursors.WaitCursor

        If MsgBoxResult.Yes <> MsgBox("デスクトップに、" & vbCrLf & "ExcelUpload_ErrorList.txt" & vbCrLf & "というファイル名で、エラー内容を出力します。" & vbCrLf & "実行しますか？",
                                      MsgBoxStyle.YesNo,
                                      "確認メッセージ") Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        ' The leading backslash is the path separator joined to the desktop path below.
        Dim filename As String = "\ExcelUpload_ErrorList.txt"

        Dim strFileFullName As String = Environment.GetFolderPath(Environment.SpecialFolder.Desktop).Trim & filename

        '出力ファイルの存在チェック
        If My.Computer.FileSystem.FileExists(strFileFullName) = True Then
            If MsgBoxResult.Yes <> MsgBox("デスクトップに、出力ファイルと同じファイルが存在します。" & vbCrLf & "上書きしますか？",
                                      MsgBoxStyle.YesNo,
                                      "確認メッセージ") Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If

        '書き込むファイルが既に存在している場合は、上書きする
        Dim swError As New StreamWriter(strFileFullName, False, Encoding.GetEncoding(932))

        'ファイルへの書き込み
        Dim ErrMsg As String
        Try
            Dim intCnt As Integer
            For intCnt = 0 To lstErrorList.Items.Count - 1
                ErrMsg = CType(lstErrorList.Items.Item(intCnt), String)
                swError.WriteLine(ErrMsg)
            Next intCnt

            MsgBox("エラー内容ファイル出力しました。", MsgBoxStyle.OkOnly, "ファイル取込")

        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
            Exit Sub
        Finally
            ' Finally also runs after the Exit Sub in the Catch, so the file is closed and the
            ' cursor restored on every path through the Try.
            swError.Close()
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Disabling the button is the whole cancel signal, polled by the read loops after each line.
    ''' It can only be clicked while a run has it enabled and DoEvents is processing messages.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        btnCancel.Enabled = False
    End Sub

    ''' <summary>
    ''' Gives the buttons back when a run stops early, so the file can be chosen and read again.
    ''' </summary>
    Private Sub EnableButtonsForRetry()
        btnCancel.Enabled = False
        btnExec.Enabled = True
        btnExecSymeren.Enabled = True
        btnSelFile.Enabled = True
        btnTemplateOut.Enabled = True
        btnQuit.Enabled = True
        chkNoQuantityChangeOK.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as btnExec_Click but for the symeren-only file: it sends no feed and makes local
    ''' updates only.
    ''' </summary>
    Private Sub btnExecSymeren_Click(sender As Object, e As EventArgs) Handles btnExecSymeren.Click
        Dim sr As StreamReader = Nothing

        lstErrorList.Items.Clear()
        Dim strFile As String = txtAmazonFile.Text.Trim

        Dim intCnt As Integer = 0

        Dim strItem() As String
        Dim ShouhinInfo As ExcelFileNaiyo
        Dim ShouhinInfos As New List(Of ExcelFileNaiyo)(New ExcelFileNaiyo() {})
        Dim SKUList As New List(Of String)
        Dim blOK As Boolean

        btnCancel.Enabled = True
        btnExec.Enabled = False
        btnExecSymeren.Enabled = False
        btnSelFile.Enabled = False
        btnTemplateOut.Enabled = False
        btnErrmsgOutput.Enabled = False
        btnQuit.Enabled = False
        chkNoQuantityChangeOK.Enabled = False

        Try
            Me.Cursor = Cursors.WaitCursor
            lblMessage.Text = ""
            txtProcCnt.Text = ""
            lblListTitle.Text = "読み込みエラーリスト"
            lstErrorList.ForeColor = Color.Red

            Application.DoEvents()

            intUpdateJikoNum = 0
            intInsertJikoNum = 0
            intDeleteJikoNum = 0
            intUpdateFbaNum = 0
            intInsertFbaNum = 0
            intDeleteFbaNum = 0
            intHenkanToFbaNum = 0
            intHenkanToJikoNum = 0

            btnErrmsgOutput.Enabled = False

            '空のチェック
            If strFile = "" Then
                MsgBox("取込ファイル名を指定してください。", MsgBoxStyle.OkOnly, "ファイル取込")
                lblMessage.Text = ""
                btnExec.Enabled = True
                btnExecSymeren.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnQuit.Enabled = True
                chkNoQuantityChangeOK.Enabled = True
                Exit Sub
            End If

            sr = New StreamReader(strFile, Encoding.GetEncoding("shift-jis"))

            ' On this path the start event is raised as soon as the file opens, before the header
            ' check, so it also fires for files that are then rejected.
            RaiseEvent Message("テキストファイル取込を開始しました。")             'イベントを発生

            lblMessage.Text = "ファイル読込中"
            Application.DoEvents()

            Dim strValue As String = ""

            '先頭行がせど楽に更新用かどうか確認
            strValue = sr.ReadLine

            ' Any header containing the title column belongs to the full-column file and is turned
            ' away first.
            If strValue.Trim.Contains("タイトル") Then
                sr.Close()
                MsgBox("ファイルの形式が違います。" & vbCrLf &
                       "これは「Amazon・せど楽に反映」専用のファイルです。", MsgBoxStyle.Critical, "ファイル取込")
                lblMessage.Text = ""
                btnExec.Enabled = True
                btnExecSymeren.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnQuit.Enabled = True
                chkNoQuantityChangeOK.Enabled = True
                Exit Sub
            End If

            ' Eight header cells, in the order Seigousei_Check_symeren reads them: action code,
            ' SKU, purchase price, price optimisation, low price, high price, shipping price, FBA.
            Dim strTitle1 As String = "追加／修正／削除／変換" & vbTab & "SKU" & vbTab & "仕入価格" & vbTab & "価格最適化" & vbTab & "下限価格" & vbTab & "上限価格" & vbTab & "送料" & vbTab & "FBA／自己発送"
            ' The diagnostic chain matches the one in btnExec_Click, except that the
            ' template-version test looks for the shipping-price column.
            If strValue.Trim.Contains(strTitle1) = False Then
                sr.Close()
                'エクセルの判定
                If strFile.EndsWith(".xls") Or
                   strFile.EndsWith(".XLS") Or
                   strFile.EndsWith(".xlsx") Or
                   strFile.EndsWith(".XLSX") Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "エクセルファイルを直接開くことはできません。" & vbCrLf &
                           "マニュアルをご覧になりファイルの変換をしてください。", MsgBoxStyle.Critical, "ファイル取込")
                    ''CSV判定
                ElseIf strValue.Trim.Contains("追加／修正／削除／変換,") = True Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "ファイルの変換はテキスト(タブ区切り)にしてください。", MsgBoxStyle.Critical, "ファイル取込")
                    '商品データ出力用ファイルの判定
                ElseIf strValue.Trim.Contains("商品ID") = True Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "全商品データ出力のファイルはそのままでは取り込めません。" & vbCrLf &
                           "エクセルファイルの取り込み用の専用ファイルに変換してください。", MsgBoxStyle.Critical, "ファイル取込")
                    '送料チェック
                ElseIf strValue.Trim.Contains("送料") = False Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "違うファイルを開いたか、テンプレートが最新版ではありません。", MsgBoxStyle.Critical, "ファイル取込")
                ElseIf strValue.Trim.Contains("追加／修正／削除／変換") = True Then
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                       "先頭行を書き換えていないか確認してください。", MsgBoxStyle.Critical, "ファイル取込")
                Else
                    MsgBox("ファイルの形式が違います。" & vbCrLf &
                           "違うファイルを開いたか、内容が正しくありません。", MsgBoxStyle.Critical, "ファイル取込")
                End If
                lblMessage.Text = ""
                btnExec.Enabled = True
                btnExecSymeren.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnQuit.Enabled = True
                chkNoQuantityChangeOK.Enabled = True
                Exit Sub
            End If

            ' Line counting, the duplicate-SKU check, cancel polling and the rule that one failed
            ' row blocks all writes work as in btnExec_Click.
            intCnt = 0
            blNG = False
            While True
                strValue = sr.ReadLine()
                If strValue Is Nothing Then Exit While
                intCnt = intCnt + 1
                If strValue.Trim = "" Then
                Else
                    strItem = strValue.Split(vbTab)
                    ShouhinInfo = New ExcelFileNaiyo()
                    blOK = Seigousei_Check_symeren(intCnt, strItem, ShouhinInfo)

                    If SKUList IsNot Nothing AndAlso SKUList.Contains(ShouhinInfo.SKU) Then
                        lstErrorList.Items.Add((intCnt + 1).ToString & "行目(" & ShouhinInfo.SKU & ")の商品のSKUは今回読み込みファイルの中の他の行と重複しています。SKUを変更してください。")
                        blOK = False
                    Else
                        SKUList.Add(ShouhinInfo.SKU)
                    End If

                    If blOK = True Then

                        ShouhinInfos.Add(ShouhinInfo)

                    Else
                        blNG = True
                    End If
                    txtProcCnt.Text = intCnt.ToString

                    Application.DoEvents()

                End If
                If btnCancel.Enabled = False Then
                    MsgBox("キャンセルされました。", MsgBoxStyle.OkOnly, "せど楽")
                    btnCancel.Enabled = False
                    btnExec.Enabled = True
                    btnSelFile.Enabled = True
                    btnTemplateOut.Enabled = True
                    btnErrmsgOutput.Enabled = True
                    btnQuit.Enabled = True
                    Exit While
                End If
            End While
            sr.Close()

            lblMessage.Text = ""
            If blNG = True Then
                Application.DoEvents()
                MsgBox("読み込んだファイルで、整合性が取れませんでした。" & vbCrLf &
                        "画面にエラーとなった商品をリストに記述してます。" & vbCrLf &
                        "リストを参考にしてファイルを修正して、再度読み込みを行ってください。", MsgBoxStyle.Critical, "ファイル取込")
                btnErrmsgOutput.Enabled = True
                EnableButtonsForRetry()
                Exit Sub
            End If

            lblListTitle.Text = "データ取込結果リスト"
            lstErrorList.Items.Clear()
            lstErrorList.ForeColor = Color.Black
            ' Only a total is shown, since every accepted row is an update.
            lstErrorList.Items.Add("処理件数合計は " & ShouhinInfos.Count.ToString & " 件です。")

            Application.DoEvents()

            '内容説明文作成
            '内容の基本部分作成
            Dim strMessageNaiyo As String = "処理件数合計は " & ShouhinInfos.Count.ToString & " 件です。" & vbCrLf & vbCrLf

            strMessageNaiyo = strMessageNaiyo & "上記で間違いないでしょうか？" & vbCrLf & "【はい】を選択しますと、処理を続行します。"
            If MsgBoxResult.Yes <> MsgBox(strMessageNaiyo, MsgBoxStyle.YesNo, "確認メッセージ") Then
                MsgBox("処理を中断しました。", MsgBoxStyle.Information, "確認メッセージ")

                btnCancel.Enabled = False
                btnExec.Enabled = True
                btnSelFile.Enabled = True
                btnTemplateOut.Enabled = True
                btnErrmsgOutput.Enabled = True
                btnQuit.Enabled = True
                Exit Sub
            End If
            lblMessage.Text = "せど楽更新中"
            Application.DoEvents()
            ' No feed file is written on this path; only the goods table changes.
            Symeren_Update_Main_symeren(ShouhinInfos)

            lblMessage.Text = "取込完了"
            Application.DoEvents()

            RaiseEvent Message("ファイル取込処理は完了しました。" & ShouhinInfos.Count.ToString & "件")             'イベントを発生

            MsgBox("ファイル取込処理は完了しました。", MsgBoxStyle.Information, "ファイル取込")

            btnQuit.Enabled = True
        Catch ex As Exception
            EnableButtonsForRetry()
            If ex.ToString.Contains("別のプロセスで使用されているため") Then
                MsgBox("ファイルが別のソフトで使われているため読み込めません。" & vbCr & "エクセルなどで開いている場合は閉じてください。")
            Else
                MsgBox(ex.ToString)
            End If
            UtilSymeren.ErrorLog(ex.ToString, False)
            Return
        Finally
            If sr Is Nothing Then
            Else
                sr.Close()
            End If
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Validates one row of the symeren-only file, whose columns edit local fields only.
    ''' </summary>
    Public Function Seigousei_Check_symeren(number As Integer, ByVal item() As String, ByRef EFN As ExcelFileNaiyo) As Boolean
        ' Columns are read as 0 action code, 1 SKU, 2 purchase price, 3 price optimisation, 4 low
        ' price, 5 high price, 6 shipping price, 7 FBA. Blank price and shipping cells become -1,
        ' which Symeren_Update_Update_symeren reads as keep the stored value.
        Dim blOK As Boolean = True
        Dim rowOrigin As String = ""

        Dim strFBA As String
        Dim strSKU999 As String

        'エラーだった時はErrorListに詳細を記述

        'アイテム数
        If item.Length < 7 Then

            ' With fewer than 7 cells the row fails at once; exactly 7 cells pass here and are
            ' then reported as missing the FBA column.
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の項目数が正しくありません。")

            Return False
        End If

        '03 FBA／自己発送
        If item.Length < 8 OrElse item(7).Trim.Length <= 0 Then
            rowOrigin = (number + 1).ToString & "行目の商品のFBA／自己発送が未設定です。"
            blOK = False
        Else
            strFBA = item(7).Trim
            If strFBA.Trim = "FBA" Or strFBA.Trim = "ＦＢＡ" Then
                EFN.isFBA = True
            Else
                EFN.isFBA = False
            End If
        End If

        EFN.isUpdate = False
        EFN.isInsert = False
        EFN.isDelete = False
        EFN.isHenkan = False

        'チェック01　追加／修正／削除／変換
        '0、修正　既存商品
        If item(0).Trim.Length <= 0 Then
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の追加／修正／削除／変換が未設定です。")
            blOK = False
        ElseIf IsNumeric(item(0)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の追加／修正／削除／変換が数字ではありません。")
            blOK = False
        ElseIf CType(item(0), Integer) = 0 Then
            '既存商品の修正
            'FBAか自己発送か？
            If EFN.isFBA = True Then
                intUpdateFbaNum += 1
            Else
                intUpdateJikoNum += 1
            End If
            EFN.isUpdate = True
        Else
            ' Only code 0 is accepted, so every row that passes is an update.
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品の追加／修正／削除／変換指定は、0(修正)で指定してください。")
            blOK = False
        End If

        '02 SKU
        If item(1).Trim.Length <= 0 Then
            lstErrorList.Items.Add((number + 1).ToString & "行目の商品のSKUが未設定です。")
            strSKU999 = ""
            blOK = False
        Else
            EFN.SKU = item(1).Trim
            strSKU999 = item(1).Trim
        End If

        'DBにSKUがあるか確認を別のロジックに切り出し
        '実行前に今のSKUの状況を切り出し
        If DB_Read(number, EFN, True) = False Then
            blOK = False
        End If

        '13 仕入価格
        If item(2).Trim = "" Then
            If EFN.isInsert = True Then
                EFN.PurchasePrice = 0
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                ' -1 marks the value as not given, and the update writer then leaves PurchasePrice
                ' out.
                EFN.PurchasePrice = -1
            End If
        ElseIf IsNumeric(item(2)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の仕入価格が数字ではありません。")
            blOK = False
        Else
            EFN.PurchasePrice = CType(item(2), Integer)
        End If

        '10 価格最適化
        If item(3).Trim.Length <= 0 Then
            If EFN.isInsert = True Then
                lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の価格最適化は必須です。")
                blOK = False
            ElseIf EFN.isUpdate = True Or EFN.isHenkan = True Then
                ' A blank cell copies the stored setting instead of using -1, since the Boolean
                ' has no unset value.
                If EFN.isDBFind = True Then
                    EFN.NotPriceChange = EFN.DB_Item.NotPriceChange
                End If
            End If
        Else
            EFN.NotPriceChange = False
            If item(3).Trim = "しない" Then EFN.NotPriceChange = True
        End If

        '12 下限価格
        If item(4).Trim = "" Then
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                EFN.LowPrice = -1
            End If
        ElseIf IsNumeric(item(4)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の下限価格が数字ではありません。")
            blOK = False
        Else
            EFN.LowPrice = CType(item(4), Integer)
        End If

        '13 上限価格
        If item(5).Trim = "" Then
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                EFN.HighPrice = -1
            End If
        ElseIf IsNumeric(item(5)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の上限価格が数字ではありません。")
            blOK = False
        Else
            EFN.HighPrice = CType(item(5), Integer)
        End If

        '15 送料
        If item(6).Trim = "" Then
            If EFN.isUpdate = True Or EFN.isHenkan = True Then
                EFN.ShippingPrice = -1
            End If
            '２、送料が未指定で修正指定や変換の時⇒未指定にする
        ElseIf IsNumeric(item(6)) = False Then
            lstErrorList.Items.Add((number + 1).ToString & "行目(" & strSKU999 & ")の商品の送料が数字ではありません。")
            blOK = False
        Else
            EFN.ShippingPrice = CType(item(6), Integer)
            '１、送料が指定されている時⇒送料を更新
            '２、送料が未指定で新規追加の時⇒未指定
        End If

        ' The missing-FBA message goes last; blOK was already set to False when it was recorded.
        If rowOrigin <> "" Then
            lstErrorList.Items.Add(rowOrigin)
        End If

        Return blOK
    End Function

    ''' <summary>
    ''' Writes each accepted row in order through Symeren_Update_Update_symeren and shows done/total
    ''' progress. Validation admits only update rows, so the isUpdate test holds for each of them.
    ''' </summary>
    Public Sub Symeren_Update_Main_symeren(ByVal EFNList As List(Of ExcelFileNaiyo))
        Dim EFN As ExcelFileNaiyo
        Dim processingCount As Integer = 0

        '1件ずつ処理
        For Each EFN In EFNList
            EFN.ExhibitDate = Now
            If EFN.isUpdate = True Then
                Symeren_Update_Update_symeren(EFN)
            End If
            processingCount += 1
            txtProcCnt.Text = CType(processingCount, String) & "/" & EFNList.Count
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Updates by SKU and FBA mode rather than by GoodsID, so every stored row with that SKU and
    ''' mode changes; with chkNoQuantityChangeOK unchecked, only rows with stock are touched. Price
    ''' columns holding -1 are left out of the SET list. Yobi is written only when ShippingPrice is
    ''' 0 or more: 0 removes the entry from the stored row's Yobi and 500 sets it to 500.
    ''' </summary>
    Public Sub Symeren_Update_Update_symeren(EFN As ExcelFileNaiyo)
        '初期処理
        Dim strSKU As String
        Dim sqlUpdate As String

        With EFN
            'アポストロフィ二つに置き換える
            strSKU = Replace(.SKU, "'", "''")

            Dim AddGoodsInfo As New Goods
            If .ShippingPrice > 0 Then
                '既存の予備情報を取り込む
                AddGoodsInfo.Yobi = EFN.DB_Item.getYobi("ALL")

                '送料
                AddGoodsInfo.addYobi("ShippingPrice", CType(.ShippingPrice, String))
            ElseIf .ShippingPrice = 0 Then
                '既存の予備情報を取り込む
                AddGoodsInfo.Yobi = EFN.DB_Item.getYobi("ALL")

                '送料
                AddGoodsInfo.delYobi("ShippingPrice")
            End If

            '出品中の商品の更新
            sqlUpdate = "Update goods Set "
            ' NotPriceChange is always written. A blank column holds the stored value here.
            sqlUpdate = sqlUpdate & " [NotPriceChange] = " & .NotPriceChange
            ' 0 is a real value and is written; only -1 is skipped.
            If .PurchasePrice >= 0 Then
                sqlUpdate = sqlUpdate & ",[PurchasePrice] = " & .PurchasePrice.ToString
            End If
            If .HighPrice >= 0 Then
                sqlUpdate = sqlUpdate & ",[HighPrice] = " & .HighPrice
            End If
            If .LowPrice >= 0 Then
                sqlUpdate = sqlUpdate & ",[LowPrice] = " & .LowPrice
            End If
            If .ShippingPrice >= 0 Then
                sqlUpdate = sqlUpdate & ",[Yobi] = '" & Replace(AddGoodsInfo.Yobi, "'", "''") & "'"
            End If
            sqlUpdate = sqlUpdate & " Where [sku] = '" & strSKU & "'"

            If .isFBA = True Then
                sqlUpdate = sqlUpdate & " And [Media] = 'FBA'"
            Else
                sqlUpdate = sqlUpdate & " And ([Media] = '' Or [Media] is null)"
            End If

            If chkNoQuantityChangeOK.Checked = False Then
                sqlUpdate = sqlUpdate & " And [Quantity] > 0"
            End If

            UtilSymeren.WriteDB(sqlUpdate)
        End With
    End Sub

End Class
End Namespace
