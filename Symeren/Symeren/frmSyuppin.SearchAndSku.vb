' Looks up a product from the entered code and fills the listing screen with it, suggests a SKU,
' and checks the SKUs that are typed in. Search runs the product lookup. It can retry with the
' ASIN from UtilSymeren.GetNewAsin, then shows the outline and other-seller data. Next it proposes
' a price, totals the stock already held, and warns about a duplicate listing. On every handled
' failure, Search puts back the previous objGoodsOutLine, sets isFinishSerch and waits on a
' frmError window. GetSKUNo builds the next SKU from Parameters.SKUpre and SKUpost. SaveSKU checks
' the entered SKU and writes the prefix and counter back to Parameters, which closes the loop for
' the next GetSKUNo call. isDoubleSKU, GetMaxSKU and txtSKU_KeyDown check goods, TempSKU and
' objcolGoods so that SKUs never collide.
Option Explicit On

Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Threading
Imports System.Text.RegularExpressions
Imports System.Web.Script.Serialization
Imports AWSMWSAccess
Imports Symeren.DataBase
Imports Symeren.SimpleHttp
Imports Symeren.DataBase.Common

Namespace Symeren
Partial Public Class frmSyuppin
    Inherits System.Windows.Forms.Form

#Region " 共通変数、構造体、関数 "
#End Region
#Region " Main Proc"
    ''' <summary>
    ''' Searches this instance.
    ''' </summary>
    ''' <history level="5" stage="作成" resion="ItnerfaceのisFbaの値読めない対応" Date="2018/01/13"></history>
    ''' <history level="5" stage="修正" resion="在庫管理_希少性チェック対応" Date="2018/12/21"></history>
    Private Sub Search()
        ' 次のコードは、標準のTry-Catchです。
        Dim ckBtnSerch As Boolean = False

        ' The outer Try only logs and shows errors that the inner handling lets through. It hides
        ' the message box for ThreadAbortException, and it does not set isFinishSerch.
        Try
            Dim objClsKeyList As New Goods
            Dim objClsKeyList_Other As New Goods
            Dim objCsvPreGoodsOutLine As GoodsOutline

            ' Snapshot of the outline already shown. Every failure path below copies it back, so a
            ' failed search does not leave a half-filled or new outline in the field.
            objCsvPreGoodsOutLine = objGoodsOutLine

            Try
                ' Reads the condition combo and the comment through Invoke on the UI thread, so
                ' the calls below can run on another thread. The results land in cmbConditionItem
                ' and txtItemComment.
                getItem(cmbCondition)
                'isbnの検索
                objGoodsOutLine = GoodsInfo.GetMWSGoodsData(Output, IdType, objClsKeyList)

                ' ckBtnSerch records that the outline lookup succeeded. The check after the Try
                ' uses it to treat a missing outline as "not found".
                If objGoodsOutLine Is Nothing = False Then
                    ckBtnSerch = True
                    'amazonの検索
                    objGoodsInfo = GoodsInfo.MWSgetGoodsInfosForNSyupin(objGoodsOutLine.ASIN, objClsKeyList, objGoodsOutLine)
                End If

                If objGoodsInfo Is Nothing = False Then

                    ' The product was found but no other sellers came back. In that case, try the
                    ' ASIN given by UtilSymeren.GetNewAsin and use its data instead.
                    If objGoodsInfo.GoodsOtherSeller.OtherSellers.Count = 0 And ckBtnSerch = True Then

                        Dim NewAsin As String = UtilSymeren.GetNewAsin(objGoodsOutLine.ASIN)

                        ' Nothing from GetNewAsin is reported as an error. An empty result, or the
                        ' same ASIN, quietly keeps the original data.
                        If Not NewAsin Is Nothing Then
                            If NewAsin <> "" And NewAsin <> objGoodsOutLine.ASIN Then
                                ' The retry fills a separate key list, objClsKeyList_Other. The
                                ' outline, the key list and the goods info are replaced only if
                                ' this second lookup returns an outline.
                                amazonPageObjGoodsOutLine = GoodsInfo.GetMWSGoodsData(NewAsin, 1, objClsKeyList_Other)

                                If amazonPageObjGoodsOutLine Is Nothing = False Then
                                    objGoodsOutLine = amazonPageObjGoodsOutLine
                                    objClsKeyList = objClsKeyList_Other
                                    objGoodsInfo = GoodsInfo.MWSgetGoodsInfosForNSyupin(objGoodsOutLine.ASIN, objClsKeyList, objGoodsOutLine)
                                End If
                            End If
                        Else
                            MsgBox("Amazonからの情報取得時にエラーが発生しました、" & vbCrLf & "サポート窓口へお問い合わせをお願いします。", vbOKOnly, "エラー")
                        End If

                    End If
                Else
                    ' Reached when objGoodsInfo is Nothing. If the outline lookup failed,
                    ' objGoodsInfo is not assigned above and keeps its earlier value; a completed
                    ' search clears it at its end. A failed outline lookup whose objGoodsInfo is
                    ' still set is caught by the ckBtnSerch check after the Try.
                    MsgBox("商品がみつかりません。Amazonで確認してください。" & vbCrLf & _
                                          "存在するはずの商品にこのメッセージが表示される場合は、" & vbCrLf & _
                                          "アマゾンの一時的な障害が考えられます。" & vbCrLf & _
                                          "時間をあけて再度お試しください。", MsgBoxStyle.OkOnly, "確認メッセージ")
                    objGoodsOutLine = objCsvPreGoodsOutLine
                    isFinishSerch = True
                    Exit Sub
                End If

            Catch ex As Exception
                '2016/12/28：保護下において情報取得中に画面が閉じられた場合のエラーはキャッチする
                If isFormClosing = True And (ex.Message.Contains("スレッドを中止しようとしました。") = True Or TypeName(ex).Equals("ThreadAbortException") = True) Then
                    ' An abort while the form is closing is only written to the log. Every other
                    ' exception goes to ErrorHandler before the message checks below.
                    ErrorLog("通常出品/検索処理中にフォームが閉じられました。例外メッセージ：" & ex.Message, True)
                Else
                    ErrorHandler.ProcessError(ex, String.Empty, "frmSyuppin Searchエラー")
                End If

                ' The branch is chosen by matching text in the exception message. Each known case
                ' restores the outline, raises Message, shows one frmError, waits, resets the ISBN
                ' box and leaves.
                If ex.Message.Contains("does not have access to the given marketplace") = True Then
                    '通常出品処理２回目以降に、MWS接続権利が無いというエラーの時、以前の商品情報が表示されてしまう問題
                    objGoodsOutLine = objCsvPreGoodsOutLine
                    RaiseEvent Message("アマゾンから、MWS接続の権利が無いというエラーが返ってきました。セラーセントラルで設定をご確認ください。")
                    isFinishSerch = True
                    If FrmError Is Nothing = True Then
                        FrmError = New frmError(Me, "アマゾンから、MWS接続の権利が無いというエラーが返ってきました。" & vbCrLf & "セラーセントラルで設定をご確認ください。", "確認メッセージ")
                        FrmError.Show()
                        SetForegroundWindow(FrmError.Handle)
                    Else
                        SetForegroundWindow(FrmError.Handle)
                    End If
                    ' Keeps the error window in front and pumps messages every 100 ms until
                    ' something else sets FrmError back to Nothing. The loop never clears it
                    ' itself, so Search blocks here until that happens.
                    Do Until FrmError Is Nothing
                        SetForegroundWindow(FrmError.Handle)
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    Loop

                    ' Empties the ISBN box, then passes Nothing. That is the same call used on
                    ' txtPrice below, which its comment describes as setting focus, so the next
                    ' code can be entered at once.
                    setCtrl("", txtISBN)
                    setCtrl(Nothing, txtISBN)

                    Exit Sub
                ElseIf ex.Message.Contains("リモート名を解決できませんでした。") = True Then
                    objGoodsOutLine = objCsvPreGoodsOutLine
                    RaiseEvent Message("ネットワークに接続できていません。ネットワーク環境をご確認ください。")
                    isFinishSerch = True
                    If FrmError Is Nothing = True Then
                        FrmError = New frmError(Me, "ネットワークに接続できていません。" & vbCrLf & "ネットワーク環境をご確認ください。", "確認メッセージ")
                        FrmError.Show()
                        SetForegroundWindow(FrmError.Handle)
                    Else
                        SetForegroundWindow(FrmError.Handle)
                    End If
                    Do Until FrmError Is Nothing
                        SetForegroundWindow(FrmError.Handle)
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    Loop
                    setCtrl("", txtISBN)
                    setCtrl(Nothing, txtISBN)

                    Exit Sub
                ElseIf ex.Message.Contains("Request signature is too far in the past and has expired") = True Then
                    objGoodsOutLine = objCsvPreGoodsOutLine
                    RaiseEvent Message("パソコンの時計が合っていないため、通常出品できません。" & ex.Message)
                    isFinishSerch = True
                    If FrmError Is Nothing = True Then
                        FrmError = New frmError(Me, "パソコンの時計が合っていないため、通常出品できません。" & vbCrLf & ex.Message, "確認メッセージ")
                        FrmError.Show()
                        SetForegroundWindow(FrmError.Handle)
                    Else
                        SetForegroundWindow(FrmError.Handle)
                    End If
                    Do Until FrmError Is Nothing
                        SetForegroundWindow(FrmError.Handle)
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    Loop
                    setCtrl("", txtISBN)
                    setCtrl(Nothing, txtISBN)
                    Exit Sub
                End If

                'その時Amazonの取得情報をなくす
                objGoodsOutLine = objCsvPreGoodsOutLine
                ' Any other exception ends up here, after the restore and with the search marked
                ' finished.
                isFinishSerch = True

                ' Same test as in the logging step above. When the form is closing and the thread
                ' was aborted, the flag is reset and no window is shown.
                If isFormClosing = True And (ex.Message.Contains("スレッドを中止しようとしました。") = True Or TypeName(ex).Equals("ThreadAbortException") = True) Then
                    '2016/12/28：保護下において情報取得中に画面が閉じられたらエラーはとりあえずOKとする
                    isFormClosing = False
                Else
                    RaiseEvent Message("通常出品での商品検索時に、想定外のエラーが発生しました。" & ex.Message)
                    If FrmError Is Nothing = True Then
                        FrmError = New frmError(Me, "通常出品での商品検索時に、想定外のエラーが発生しました。" & vbCrLf & ex.Message, "確認メッセージ")
                        FrmError.Show()
                        SetForegroundWindow(FrmError.Handle)
                    Else
                        SetForegroundWindow(FrmError.Handle)
                    End If
                    Do Until FrmError Is Nothing
                        SetForegroundWindow(FrmError.Handle)
                        Threading.Thread.Sleep(100)
                        Application.DoEvents()
                    Loop
                    ' The form may have lost its handle while the wait loop ran, so the ISBN box
                    ' is touched only if the handle still exists.
                    If Me.IsHandleCreated Then
                        setCtrl("", txtISBN)
                        setCtrl(Nothing, txtISBN)
                    End If
                End If

                Exit Sub
            End Try

            ' The outline lookup found nothing. The "not found" window is shown and the search
            ' ends. The outline is put back only when no error window was already open.
            If ckBtnSerch = False Then
                isFinishSerch = True
                If FrmError Is Nothing = True Then
                    objGoodsOutLine = objCsvPreGoodsOutLine
                    FrmError = New frmError(Me, "商品がみつかりません。Amazonで確認してください。" & vbCrLf & _
                                          "存在するはずの商品にこのメッセージが表示される場合は、" & vbCrLf & _
                                          "アマゾンの一時的な障害が考えられます。" & vbCrLf & _
                                          "時間をあけて再度お試しください。", "確認メッセージ")
                    FrmError.Show()
                    SetForegroundWindow(FrmError.Handle)

                Else
                    SetForegroundWindow(FrmError.Handle)
                End If
                Do Until FrmError Is Nothing
                    SetForegroundWindow(FrmError.Handle)
                    Threading.Thread.Sleep(100)
                    Application.DoEvents()
                Loop
                setCtrl("", txtISBN)
                setCtrl(Nothing, txtISBN)
                Exit Sub
            End If

            ' From here on, objGoodsInfo is known to be non-Nothing, because each path that leaves
            ' it empty has already exited.
            objGoodsOtherSeller = objGoodsInfo.GoodsOtherSeller

            '配送状況表示
            objGoodsOutLine.ShippingState = CreateHasouMoji(objGoodsInfo, objGoodsOutLine.PublicationDate)

            ' Both display calls use the data that may have been replaced by the newer-ASIN retry
            ' above.
            DispGoodsOutLine(objGoodsOutLine)
            DispGoodsExhibit(objGoodsOtherSeller)

            '一筆目のMakeSKUは実行する
            setCtrl(GetSKUNo(), txtSKU)

            ' === 2016/08/16 仕入価格取得方法 START ========================
            Dim TmpPriceStr As Integer

            ' Suggested purchase price. For Rare with Price 0, use the first seller whose UorC is
            ' "N", or 0 if there is none. For Rare books, use Price. For other Rare items, take
            ' the first seller's total (or Price when there are no sellers); under 3000 becomes
            ' 15000, otherwise it is multiplied by 5. For example, 2500 gives 15000 and 4000 gives
            ' 20000.
            If Condition = ConditionItem.Rare Then

                If objGoodsOutLine.Price = 0 Then
                    For Each OS As OtherSeller In objGoodsInfo.GoodsOtherSeller.OtherSellers
                        If CStr(OS.UorC) = "N" Then
                            TmpPriceStr = OS.Price
                            Exit For
                        End If
                    Next
                Else
                    If objGoodsOutLine.Genre = "Book" Then
                        TmpPriceStr = objGoodsOutLine.Price
                    Else
                        If objGoodsInfo.GoodsOtherSeller.OtherSellers.Count > 0 Then
                            TmpPriceStr = objGoodsInfo.GoodsOtherSeller.OtherSellers(0).Totalprice
                        Else
                            TmpPriceStr = objGoodsOutLine.Price
                        End If

                        If TmpPriceStr < 3000 Then
                            TmpPriceStr = 15000
                        Else
                            TmpPriceStr = TmpPriceStr * 5
                        End If

                    End If
                End If
            Else
                ' For conditions other than Rare, take the first seller's total or Price, multiply
                ' by 1.5 and round with CInt, which rounds halves to even: 1999 gives 2998. With
                ' no other sellers the result is raised to at least 5000, so 3000 gives 4500 with
                ' sellers and 5000 without.
                If objGoodsInfo.GoodsOtherSeller.OtherSellers.Count > 0 Then
                    TmpPriceStr = objGoodsInfo.GoodsOtherSeller.OtherSellers(0).Totalprice
                Else
                    TmpPriceStr = objGoodsOutLine.Price
                End If
                '仕入れ価格は1.5倍にして表示
                TmpPriceStr = CInt(TmpPriceStr * 1.5)
                If objGoodsInfo.GoodsOtherSeller.OtherSellers.Count < 1 And TmpPriceStr < 5000 Then
                    TmpPriceStr = 5000
                End If
            End If


            setCtrl(TmpPriceStr, txtPrice)
            ' === 2016/08/16 仕入価格取得方法 END ========================

            '自己在庫数・FBA在庫数　チェック
            Dim dsMyTotalData As DataSet = UtilSymeren.ReadDB("Select goods.* FROM goods Where [Product-id] = '" & Replace(objGoodsOutLine.ASIN, "'", "''") & "'", "goods")
            Dim dataCount As Integer = 0
            Dim dataCountFBA As Integer = 0
            If Not dsMyTotalData Is Nothing Then
                For Each dr As DataRow In dsMyTotalData.Tables(0).Rows
                    If Not IsDBNull(dr.Item("Media")) AndAlso dr.Item("Media") = "FBA" Then
                        dataCountFBA += dr.Item("Quantity")
                    Else
                        dataCount += dr.Item("Quantity")
                    End If
                Next
            End If

            ' objGoodsRegist takes the registration part of the goods info, and the two stock
            ' totals are stored on it as well as displayed.
            objGoodsRegist = objGoodsInfo.GoodsRegist

            objGoodsRegist.MyTotal = dataCount
            objGoodsRegist.MyTotalFBA = dataCountFBA

            setCtrl(dataCount, txtMyTotal)
            setCtrl(dataCountFBA, txtMyTotalFBA)
            '重複商品チェック
            If checkSameAsinCond(objGoodsOutLine.ASIN, cmbConditionItem.Split(" ")(0), txtItemComment, isFBA) = True Then
                ' Reached when checkSameAsinCond finds a match for the ASIN, the first
                ' space-separated token of the selected condition text, the comment and isFBA. The
                ' search goes on after the warning window is closed.
                If FrmError Is Nothing = True Then
                    FrmError = New frmError(Me, "重複登録があります。" & vbCrLf & "同時に「商品検索」を開いてご確認ください。", "確認メッセージ")
                    FrmError.Show()
                    SetForegroundWindow(FrmError.Handle)
                Else
                    SetForegroundWindow(FrmError.Handle)
                End If
                Do Until FrmError Is Nothing
                    SetForegroundWindow(FrmError.Handle)
                    Threading.Thread.Sleep(100)
                    Application.DoEvents()
                Loop
            End If

            ' Sentinel value, so the first seller whose condition is not ShiyoZumi sets the
            ' minimum. If there are no such sellers, TotalLowPrice stays 999999999.
            TotalLowPrice = 999999999

            For Each OS As OtherSeller In objGoodsInfo.GoodsOtherSeller.OtherSellers '一番安い新品を取得
                If OS.ConditionSymeren <> ConditionItem.ShiyoZumi Then
                    If TotalLowPrice > OS.Totalprice Then
                        TotalLowPrice = OS.Totalprice
                    End If
                End If
            Next

            '単価にフォーカスセット（単価をTextChangeイベントを通し単価のチェックが行われる）　計算結果が表示される③
            setCtrl(Nothing, txtPrice)

            'AMAZON情報取得用のオブジェクトを破棄（メモリを解放する）
            objGoodsInfo = Nothing

            ' Marks the search finished on the successful path. The handled failure paths above
            ' set it themselves before exiting.
            isFinishSerch = True

        Catch ex As Exception
            ' Last-resort handler: the full exception text is logged, and shown to the user unless
            ' it is a ThreadAbortException.
            ErrorLog(ex.ToString(), False)
            If Not TypeName(ex).Equals("ThreadAbortException") Then
                MsgBox(ex.ToString(), MsgBoxStyle.OkOnly)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Runs setItem on the form's thread through Invoke and waits for it to finish, so the fields
    ''' are filled before Search continues.
    ''' </summary>
    Private Sub getItem(ByVal Combo As ComboBox)
        Dim d As New setItemCallBack(AddressOf setItem)
        Me.Invoke(d, New Object() {Combo})
    End Sub
    ''' <summary>
    ''' Copies the selected condition text and the comment text into fields for Search. SelectedItem
    ''' must not be Nothing, or ToString throws.
    ''' </summary>
    Private Sub setItem(ByVal Combo As ComboBox)
        cmbConditionItem = Combo.SelectedItem.ToString
        txtItemComment = txtComment.Text
    End Sub
#End Region

#Region "  その他" '2004
    ''' <summary>
    ''' Gets the SKU no.
    ''' </summary>
    ''' <returns>System.String.</returns>
    ''' <history level="5" stage="修正" resion="ODBC廃止" Date="2017/2/8"></history>
    ''' <history level="5" stage="修正" resion="SKUの入力項目の書式設定" Date="2017/3/2"></history>
    Private Function GetSKUNo() As String
        ' SKUpre is the prefix of the last saved SKU and SKUpost its counter; SaveSKU writes both.
        ' Text already typed in txtSKU always wins over a generated SKU.
        Dim GetSKUPre As String = Parameters.SKUpre
        Dim GetSKUPost As String
        Dim Kariban As String
        Dim TmpKariban As String = Parameters.SKUpost

        '入力待ちの時SKUをつくる

        If txtSKU.Text.Trim <> "" Then 'SKU入力欄になにか入ってる場合（　例「EXTST-001」　）
            GetSKUNo = txtSKU.Text.Trim
        Else                           'なにも入力されていない場合
            ' With OSKUFlg off, no SKU is generated and the empty string is returned.
            If dbEnvironment.Environment.OSKUFlg = False Then
                Kariban = ""
            Else    '旧パス環境の設定がある場合
                ' Allow-all mode keeps the trailing digits of SKUpost and adds one at the same
                ' width. For example, SKUpre "ABC-" with SKUpost "0099" gives the mask "0000" and
                ' the SKU "ABC-0100".
                If dbEnvironment.Environment.OSKUPrefix = "２．すべて許可" Then
                    Dim Reg As Regex = New Regex("[\d]+$")
                    Dim mc As MatchCollection
                    mc = Reg.Matches(TmpKariban)
                    If mc.Count > 0 Then
                        TmpKariban = mc.Item(0).ToString()

                        Dim cnt As Integer
                        Dim StrKariban As String
                        For cnt = 0 To TmpKariban.Length - 1
                            StrKariban += "0"
                        Next

                        If TmpKariban.Length = 0 Then
                            TmpKariban = ""
                        Else
                            TmpKariban = Format(CDec(TmpKariban) + 1, StrKariban)
                        End If

                        Kariban = GetSKUPre & TmpKariban

                        Dim intKariban As Decimal

                        If TmpKariban = "" Then
                            intKariban = 0
                            StrKariban = "00"
                        Else
                            intKariban = CDec(TmpKariban)
                        End If

                        Kariban = GetSKUPre & Format(intKariban, StrKariban)

                        ' If the candidate is taken, restart from the highest stored SKU with this
                        ' prefix, plus one, and step until it is free. For example, "ABC-0100" is
                        ' taken and the maximum is "ABC-0150", so the result is "ABC-0151". A
                        ' non-numeric remainder parses as 0, so counting restarts at 1.
                        If isDoubleSKU(Kariban) Then  '仮ばんがすでに登録されていた場合
                            Kariban = getMaxSKU(GetSKUPre)
                            intKariban = getMaxPostSKU(GetSKUPre, Kariban)
                            intKariban = intKariban + 1
                            TmpKariban = Format(CDec(TmpKariban) + 1, StrKariban)
                            Kariban = GetSKUPre & Format(intKariban, StrKariban)
                            While isDoubleSKU(Kariban)
                                intKariban = intKariban + 1
                                Kariban = GetSKUPre & Format(intKariban, StrKariban)
                            End While
                        End If

                    Else
                        ' SKUpost has no trailing digits, so the prefix alone is offered.
                        Kariban = GetSKUPre
                    End If

                Else

                    ' The pattern finds a run of five characters shaped like yyMMdd digits. Start
                    ' a new day's sequence if the prefix is empty, or if it has such a run and its
                    ' last six characters are not today's yyMMdd. A yyyyMMdd prefix written today
                    ' ends in today's yyMMdd, so it counts as current.
                    Dim ShortReg As Regex = New Regex("[0-9][0-1][0-9][0-3][0-9]")

                    ' SKURe( 最後の登録したSKU接頭語 )に数字は入っておらず、　SKUpostは仮番の積算された数字
                    If GetSKUPre Is Nothing OrElse GetSKUPre = "" OrElse _
                        ShortReg.Match(GetSKUPre).Success = True AndAlso GetSKUPre.Substring(GetSKUPre.Length - 6, 6) <> Format(Now(), "yyMMdd") Then
                        With dbEnvironment.Environment
                            If .OSKUFlg = True Then
                                Select Case .OSKUPrefix
                                    Case "１．YYYYMMDD"
                                        'SKUpre<当日>
                                        ' 本日の日付を、SKU接頭語（デフォルトは本日の日付）と、SKUの仮番（デフォルトは「001」）にし、
                                        'それをウィンドウのSKUフォームに表示する

                                        GetSKUPost = Format(Now(), "yyyyMMdd")
                                End Select
                            Else
                                GetSKUPost = Format(Now(), "yyyyMMdd")
                            End If
                        End With
                        ' A new day, or a new prefix, starts its counter at 001, and
                        ' isChangeDateFirst records the reset.
                        TmpKariban = "001"
                        isChangeDateFirst = True
                    Else
                        ' SKURe( 最後の登録したSKU接頭語 )に数字(本日の日付)が入っているとき
                        GetSKUPost = GetSKUPre

                        ' The prefix is still current, so the stored counter goes up by one at
                        ' three digits: "041" becomes "042", and an empty counter becomes "001".
                        If TmpKariban = "" Then
                            TmpKariban = "000"
                        End If
                        TmpKariban = CStr(Format(CInt(TmpKariban) + 1, "000"))
                        isChangeDateFirst = False

                    End If
                    Kariban = GetSKUPost & "-" & TmpKariban

                    Dim intKariban As Decimal
                    intKariban = CDec(TmpKariban)
                    ' Skips SKUs that are already taken in goods, TempSKU or objcolGoods. Past 999
                    ' the "000" format simply widens to four digits.
                    While isDoubleSKU(Kariban)  '仮ばんがすでに登録されていた場合
                        intKariban = intKariban + 1
                        Kariban = GetSKUPost & "-" & Format(intKariban, "000")
                    End While

                End If

            End If

            GetSKUNo = Kariban
        End If

    End Function

    ''' <summary>
    ''' Saves the SKU.
    ''' </summary>
    ''' <param name="isNew">if set to <c>true</c> [is new].</param>
    ''' <returns><c>true</c> if the SKU was accepted, <c>false</c> otherwise.</returns>
    ''' <history level="5" stage="修正" resion="ODBC廃止" Date="2017/2/8"></history>
    ''' <history level="5" stage="修正" resion="SKUの入力項目の書式設定" Date="2017/3/2"></history>
    Private Function SaveSKU(ByVal isNew As Boolean) As Boolean

        ' Returns False without changing Parameters if the SKU is empty, badly formed or already
        ' taken. Only an accepted SKU with isNew set updates SKUpre and SKUpost.
        Dim key As String = txtSKU.Text.Trim
        Dim strArray As String()

        If key = "" Then
            MsgBox("SKUを入力してください", MsgBoxStyle.Critical, "確認メッセージ")
            Return False
        End If

        strArray = key.Split("-")

        ' Outside allow-all mode the SKU must split on "-" into exactly two parts: a non-empty
        ' prefix and a numeric suffix.
        If dbEnvironment.Environment.OskuPrefix <> "２．すべて許可" Then
            If strArray.Length <> 2 Then
                MsgBox("SKUは、「○○○○○○○○-○○○」の形式で「－（ハイフン）」で区切って入力してください。ハイフンの後は、３桁以内の数値のみです。", MsgBoxStyle.Critical, "確認メッセージ")
                Return False
            Else
                If strArray(0) = "" Or strArray(1) = "" Or Not IsNumeric(strArray(1)) Then
                    MsgBox("SKUは、「○○○○○○○○-○○○」の形式で「－（ハイフン）」で区切って入力してください。ハイフンの後は、３桁以内の数値のみです。", MsgBoxStyle.Critical, "確認メッセージ")
                    Return False
                End If

            End If
        End If
        ' Removes any TempSKU row tagged with this registration's hash before the duplicate check.
        ' A row left by an earlier failed attempt of this same object is therefore not counted
        ' against it.
        UtilSymeren.WriteDB("DELETE Hash FROM TempSKU WHERE Hash=" & objGoodsRegist.GetHashCode())

        If isDoubleSKU(key) Then
            MessageBox.Show("SKU番号が既に登録されています。修正して下さい。", "重複チェック", MessageBoxButtons.OK, _
            MessageBoxIcon.Exclamation)
            ' After a duplicate, a TempSKU row is written with the PC id, objGoodsRegist.SKU and
            ' the hash. isDoubleSKU sees that row as taken until the next SaveSKU call removes it.
            UtilSymeren.WriteDB("Insert Into TempSKU ([PCID], [SKU], [Hash]) Values ('" & _
                                Replace(UtilSymeren.getPassword(), "'", "''") & "','" _
                                & Replace(objGoodsRegist.SKU, "'", "''") & "'," & objGoodsRegist.GetHashCode() & ")")
            Return False
        End If

        Dim strTmpPost As String = txtSKU.Text.Trim
        Dim strTmpPre As String
        Dim strPost As String = Parameters.SKUpost

        Dim strPre As String = Parameters.SKUpre

        If strPost IsNot Nothing Then
            strPost.Trim()
        End If
        If strPre IsNot Nothing Then
            strTmpPre = strPre.Trim()
        Else
            strTmpPre = ""
        End If

        ' Allow-all mode splits the typed SKU into trailing digits and the rest. For example,
        ' "ABC-0100" gives tmpPost "0100" and tmpPre "ABC-", and "SHOP" gives "SHOP" and "".
        If dbEnvironment.Environment.OSKUPrefix = "２．すべて許可" Then

            Dim Reg As Regex = New Regex("[\d]+$")
            Dim mc As MatchCollection
            Dim tmpPost As String
            Dim tmpPre As String

            mc = Reg.Matches(strTmpPost)
            If mc.Count > 0 Then
                tmpPost = mc.Item(0).ToString()
                tmpPre = strTmpPost.Substring(0, strTmpPost.Length - tmpPost.Length)
            Else
                tmpPre = strTmpPost.Trim
                tmpPost = ""
            End If

            If isNew = True Then
                '今回のKEYと0詰め数を取得

                Dim cnt As Integer
                Dim TmpKariban As Integer
                If Not tmpPost Is Nothing Then
                    TmpKariban = tmpPost.Length - 1
                Else
                    TmpKariban = 0
                End If

                If TmpKariban = -1 Then TmpKariban = 0

                ' When the prefix changes, the counter is replaced by zeros of the old width.
                ' Typing "XYZ-0100" after "ABC-" stores "0000", so GetSKUNo next offers
                ' "XYZ-0001"; keeping "ABC-" stores "0100", so it next offers "ABC-0101". An empty
                ' suffix becomes a single "0".
                If strTmpPre <> tmpPre Then
                    tmpPost = ""
                    For cnt = 0 To TmpKariban
                        tmpPost += "0"
                    Next
                End If

                Parameters.SKUpre = tmpPre
                Parameters.SKUpost = tmpPost
            End If
        Else
            ' Standard mode stores the typed suffix, or "000" when the prefix differs from the
            ' stored one. "SHOP-007" after "SHOP" leads to "SHOP-008" next time; "NEW-005" leads
            ' to "NEW-001".
            If isNew = True Then
                '今回のKEYと0詰め数を取得

                Parameters.SKUpost = strArray(1)
                If strPre <> strArray(0) And isNew = True Then
                    Parameters.SKUpost = "000"
                End If

                Parameters.SKUpre = strArray(0)
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Handles the KeyDown event of the txtSKU control.
    ''' </summary>
    ''' <param name="sender">The sender.</param>
    ''' <param name="e">The <see cref="KeyEventArgs"/> instance containing the event data.</param>
    ''' <history level="5" stage="修正" resion="ODBC廃止" Date="2017/2/8"></history>
    Private Sub txtSKU_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtSKU.KeyDown
        Dim key As String = txtSKU.Text.Trim

        '2017/06/23
        '        入力されたSKUは重複がないかどうかチェックする
        '        入力されたSKUがSKU、TempSKUテーブルの最大値より小さい場合は、
        '        最大値を返すことによって重複をさける。
        '10000を越す場合別のSKUを入力してもらう。

        If e.KeyCode = Keys.Enter Then
            Dim result As DataSet
            result = UtilSymeren.ReadDB("SELECT TOP 1 goods.SKU FROM goods WHERE (((goods.SKU) Like '" & "%" & Replace(key, "'", "''") & "%" & "'))" & " ORDER BY goods.SKU DESC", "goods")
            Dim goodsSkuNo As Integer
            Dim tempSkuNo As Integer

            If Not result Is Nothing Then
                ' As in isDoubleSKU, a non-Nothing DataSet from ReadDB is taken to hold at least
                ' one row, so Rows(0) is read directly.
                goodsSkuNo = GetSKUSuffixNo(CStr(result.Tables(0).Rows(0).Item(0)))
            Else
                goodsSkuNo = 0
            End If

            result = UtilSymeren.ReadDB("SELECT TOP 1 TempSKU.SKU FROM TempSKU WHERE (((TempSKU.SKU) Like '" & "%" & Replace(key, "'", "''") & "%" & "'))" & " ORDER BY TempSKU.SKU DESC", "TempSKU")
            If Not result Is Nothing Then
                tempSkuNo = GetSKUSuffixNo(CStr(result.Tables(0).Rows(0).Item(0)))
            Else
                tempSkuNo = 0
            End If

            Dim intSKU As Integer
            intSKU = CInt(IIf((goodsSkuNo < tempSkuNo), tempSkuNo, goodsSkuNo))
            intSKU = intSKU + 1
            ' The four-digit suffix is full only when the next number is exactly 10000. In that
            ' case the text is left unchanged and the user must enter a different SKU.
            If intSKU = 10000 Then
                MsgBox("SKUの空きがありません別のＳＫＵを入力してください。", MsgBoxStyle.Critical, "確認メッセージ")
                Exit Sub
            End If

            txtSKU.Text = key & "-" & Format(intSKU, "0000")

        End If
    End Sub

    ''' <summary>
    ''' Parses the second "-" segment of the SKU: "A-12-3" gives 12. No hyphen, or a non-integer
    ''' segment, gives 0.
    ''' </summary>
    Private Function GetSKUSuffixNo(ByVal sku As String) As Integer
        Dim parts As String() = sku.Split("-"c)
        Dim no As Integer
        If parts.Length > 1 AndAlso Integer.TryParse(parts(1), no) Then
            Return no
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Returns the higher of the string-wise maximum SKUs starting with the prefix in goods and in
    ''' TempSku. The TempSku value wins when goods has none, and the result is empty when neither
    ''' table has a match.
    ''' </summary>
    Private Function GetMaxSKU(ByVal pre As String) As String
        '前方一致検索
        pre = Replace(pre, "'", "''", 1, -1, CompareMethod.Text)

        Dim dsResult As DataSet = ReadDB("Select Max(SKU) as MaxSku From goods where SKU Like '" & pre & "%'", "goods")
        Dim sqlSKU1 As String
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                'ここでSKUを決める
                sqlSKU1 = dr("MaxSku").ToString()
            Next
        End If

        dsResult = ReadDB("Select Max(SKU) as MaxSku From TempSku where SKU Like '" & pre & "%'", "TempSku")
        Dim sqlSKU2 As String
        If Not dsResult Is Nothing Then
            For Each dr As DataRow In dsResult.Tables(0).Rows
                'ここでSku2を決める
                sqlSKU2 = dr("MaxSku").ToString()
            Next
        End If
        If String.IsNullOrEmpty(sqlSKU1) OrElse sqlSKU2 > sqlSKU1 Then
            Return sqlSKU2  '文字列の比較を行う
        Else
            Return sqlSKU1
        End If
    End Function

    ''' <summary>
    ''' Removes every occurrence of the prefix from the SKU and parses the rest as a number:
    ''' "ABC-0150" with "ABC-" gives 150. Text that does not parse gives 0.
    ''' </summary>
    Private Function GetMaxPostSKU(ByVal pre As String, ByVal maxSku As String) As Decimal
        Dim result As Decimal
        '数値か？
        If Decimal.TryParse(Replace(maxSku, pre, "", 1, -1, CompareMethod.Binary), result) Then
            Return result
        Else
            Return New Decimal
        End If
    End Function

    ''' <summary>
    ''' A SKU counts as taken if goods or TempSKU returns any row for it, or if objcolGoods.CheckSKU
    ''' reports it.
    ''' </summary>
    Private Function isDoubleSKU(ByVal strTmpSKUNo As String) As Boolean
        Dim sqlStr As String
        strTmpSKUNo = Replace(strTmpSKUNo, "'", "''", 1, -1, CompareMethod.Text)
        sqlStr = "Select SKU From goods where SKU = '" & strTmpSKUNo & "'"
        Dim dsResult As DataSet = ReadDB(sqlStr, "goods")
        Dim blnResult1 As Boolean = Not dsResult Is Nothing

        sqlStr = "Select SKU From TempSKU where SKU = '" & strTmpSKUNo & "'"
        dsResult = ReadDB(sqlStr, "TempSKU")
        Dim blnResult2 As Boolean = Not dsResult Is Nothing

        Return blnResult1 Or blnResult2 Or objcolGoods.CheckSKU(strTmpSKUNo)

    End Function
    '関数：ＩＳＢＮコード変換処理
    '第１引数：strIsbnNo その他出品_10月_pg1に実装
    Private Function ConvISBN(ByVal strIsbnNo As String) As String
        ' ISBN-10 check digit for the first nine digits, weighted 10 down to 2. For example,
        ' "030640615" sums to 130, and 11 - 130 Mod 11 = 2 gives "2". A result of 10 becomes "X"
        ' and 11 becomes "0". A non-digit in the first nine positions makes CInt throw.
        Dim intIsbnSum As Integer
        Dim intRemainder As Integer
        Dim newIsbn As String
        intIsbnSum = CInt(Mid(strIsbnNo, 1, 1)) * 10 + CInt(Mid(strIsbnNo, 2, 1)) * 9 + CInt(Mid(strIsbnNo, 3, 1)) * 8 + _
                    CInt(Mid(strIsbnNo, 4, 1)) * 7 + CInt(Mid(strIsbnNo, 5, 1)) * 6 + CInt(Mid(strIsbnNo, 6, 1)) * 5 + _
                    CInt(Mid(strIsbnNo, 7, 1)) * 4 + CInt(Mid(strIsbnNo, 8, 1)) * 3 + CInt(Mid(strIsbnNo, 9, 1)) * 2
        intRemainder = 11 - intIsbnSum Mod 11
        If intRemainder = 10 Then
            newIsbn = "X"
        ElseIf intRemainder = 11 Then
            newIsbn = "0"
        Else
            newIsbn = CStr(intRemainder)
        End If
        Return newIsbn
    End Function

    Private Sub DispData(ByVal objGoodsInfo As GoodsInfo)

        ' Clears the screen before filling it, so fields from the previous record do not remain.
        InitScreen(True)

        '配送状況表示
        objGoodsInfo.GoodsOutline.ShippingState = CreateHasouMoji(objGoodsInfo, objGoodsInfo.GoodsOutline.PublicationDate)

        DispGoodsOutLine(objGoodsInfo.GoodsOutline)
        DispGoodsExhibit(objGoodsInfo.GoodsOtherSeller)
        DispGoodsDetail(objGoodsInfo.GoodsRegist)

        ' The progress label shows objcolGoods' current position against its MaxRecNo.
        lblProcCont.Text = "処理件数：" & objcolGoods.CurrentPos & "/" & objcolGoods.MaxRecNo

        btnDispChange()

    End Sub

#End Region

End Class
End Namespace
