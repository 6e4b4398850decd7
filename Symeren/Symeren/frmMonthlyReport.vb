' Builds a monthly sales report for the month picked in cmbMonth and shows it in a preview window.
' On load, setCombo fills the month list starting from a saved first month or from the oldest
' ExhibitDate in goods, and choosing an item sets selectMonth and the date range from datStartDate
' up to but not including datEndDate. The report button runs startPrint, MakeMonthlyReport and
' endPrint in that order. MakeMonthlyReport writes and saves the expense inputs, computes
' SatuSyokeihi, TukiSyokeihi and DayCount, then calls setDailyData, which reads goods by
' PurchaseDay and then by ExhibitDate to fill one row per day plus totals.
Imports JalvoRia.VBReport

Namespace Symeren
Public Class frmMonthlyReport

    ''' <summary>
    ''' Kept between clicks; startPrint clears it and endPrint reuses it while it is still visible,
    ''' so repeated reports share one preview window.
    ''' </summary>
    Private previewForm As frmPreview
    Private strmExcel As System.IO.Stream
    Public MainFrm As frmMain

    '選択年月
    Private selectMonth As Date
    '選択年月の対象期間開始日（ex:2015/4/1～2015/4/30→2015/4/1)
    Private datStartDate As Date
    '選択年月の対象期間終了日（ex:2015/4/1～2015/4/30→2015/5/1)
    Private datEndDate As Date

    '一冊当たりの諸経費
    Private SatuSyokeihi As Integer
    '一ヶ月あたりの経費
    Private TukiSyokeihi As Integer
    ''' <summary>
    ''' Number of day rows in the report: today's day number for the current month, otherwise the
    ''' whole month's length. setDailyData sizes its arrays with it and divides by it for the daily
    ''' averages.
    ''' </summary>
    Private DayCount As Integer

    Public Sub New()

        ' このコール は、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Public Sub New(ByVal _MainFrm As frmMain)

        ' このコール は、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MainFrm = _MainFrm

    End Sub

    ''' <summary>
    ''' Only the constructor that takes a frmMain sets MainFrm; closing clears the main form's
    ''' MonthryReporFrm field so it no longer points at this closed window.
    ''' </summary>
    Private Sub frmMonthlyReport_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        MainFrm.MonthryReporFrm = Nothing
    End Sub

    ''' <summary>
    ''' setCombo runs first so that a month is already selected, and the dates set, before the user
    ''' can press the report button; the text boxes then show the last saved expense values.
    ''' </summary>
    Private Sub frmMonthlyReport_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            '画面初期設定
            setCombo()
            txtKompo.Text = Parameters.Kompo
            txtSouryou.Text = Parameters.Souryou
            txtAMP.Text = Parameters.AMP
            txtKeitai.Text = Parameters.Keitai
            txtKotu.Text = Parameters.Kotu
            txtTool.Text = Parameters.Tool
            txtJinken.Text = Parameters.Jinken
            txtSonota.Text = Parameters.Sonota


        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try

    End Sub

    ''' <summary>
    ''' 月次レポート作成ボタンクリック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnHyoji_Click(sender As Object, e As EventArgs) Handles btnHyoji.Click

        Try


            '2017年以降はマーケットプレイス支払手数料の率が変わる関係で、諸経費の算定のしかたが変わります。
            '反映のため書籍の手数料を80円に変更します
            If datStartDate >= CDate("2017/11/1") Then
                ' Only months starting on or after 2017/11/1 change these rates; for earlier
                ' months this method leaves them as they are.
                SeiyakuryoBook = 80
                SeiyakuryoMusic = 140
                SeiyakuryoDVD = 140
                SeiyakuryoVHS = 30
            End If


            ' startPrint must open the template before MakeMonthlyReport writes cells, and
            ' endPrint(False) closes the report and shows the preview instead of printing.
            startPrint()
            MakeMonthlyReport(CellReport1)
            endPrint(False)

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try

    End Sub

    Private Sub MakeMonthlyReport(ByVal cReport)

        Dim head = "月次レポート"
        cReport.Page.Start(head, "1")

        ' Page setup has to follow Page.Start, which opens the page the cell writes below go to.
        prMonthlyReportFormat(cReport)

        '一冊あたり諸経費
        cReport.Cell("D42").Value = "\" & IIf(txtKompo.Text.Trim = "", 0, txtKompo.Text.Trim)
        cReport.Cell("D43").Value = "\" & IIf(txtSouryou.Text.Trim = "", 0, txtSouryou.Text.Trim)

        '一ヶ月あたり経費
        cReport.Cell("G42").Value = "\" & IIf(txtAMP.Text.Trim = "", 0, txtAMP.Text.Trim)
        cReport.Cell("G43").Value = "\" & IIf(txtKeitai.Text.Trim = "", 0, txtKeitai.Text.Trim)
        cReport.Cell("G44").Value = "\" & IIf(txtKotu.Text.Trim = "", 0, txtKotu.Text.Trim)
        cReport.Cell("G45").Value = "\" & IIf(txtTool.Text.Trim = "", 0, txtTool.Text.Trim)
        cReport.Cell("G46").Value = "\" & IIf(txtJinken.Text.Trim = "", 0, txtJinken.Text.Trim)
        cReport.Cell("G47").Value = "\" & IIf(txtSonota.Text.Trim = "", 0, txtSonota.Text.Trim)

        ' Saving the inputs here makes the next Load show them again.
        Parameters.Kompo = IIf(txtKompo.Text.Trim = "", 0, txtKompo.Text.Trim)
        Parameters.Souryou = IIf(txtSouryou.Text.Trim = "", 0, txtSouryou.Text.Trim)
        Parameters.AMP = IIf(txtAMP.Text.Trim = "", 0, txtAMP.Text.Trim)
        Parameters.Keitai = IIf(txtKeitai.Text.Trim = "", 0, txtKeitai.Text.Trim)
        Parameters.Kotu = IIf(txtKotu.Text.Trim = "", 0, txtKotu.Text.Trim)
        Parameters.Tool = IIf(txtTool.Text.Trim = "", 0, txtTool.Text.Trim)
        Parameters.Jinken = IIf(txtJinken.Text.Trim = "", 0, txtJinken.Text.Trim)
        Parameters.Sonota = IIf(txtSonota.Text.Trim = "", 0, txtSonota.Text.Trim)

        '諸経費合計
        SatuSyokeihi = CInt(IIf(txtKompo.Text.Trim = "", 0, txtKompo.Text.Trim)) +
            CInt(IIf(txtSouryou.Text.Trim = "", 0, txtSouryou.Text.Trim))
        ' With "#,###" a total of 0 prints no digits, so the cell shows only the yen sign.
        cReport.Cell("D44").Value = "\" & SatuSyokeihi.ToString("#,###")

        TukiSyokeihi = CInt(IIf(txtAMP.Text.Trim = "", 0, txtAMP.Text.Trim)) +
             CInt(IIf(txtKeitai.Text.Trim = "", 0, txtKeitai.Text.Trim)) +
             CInt(IIf(txtKotu.Text.Trim = "", 0, txtKotu.Text.Trim)) +
             CInt(IIf(txtTool.Text.Trim = "", 0, txtTool.Text.Trim)) +
             CInt(IIf(txtJinken.Text.Trim = "", 0, txtJinken.Text.Trim)) +
             CInt(IIf(txtSonota.Text.Trim = "", 0, txtSonota.Text.Trim))
        cReport.Cell("G48").Value = "\" & TukiSyokeihi.ToString("#,###")

        '選択年月
        cReport.Cell("E4").Value = selectMonth.Year & "年" & selectMonth.Month & "月　月次レポート"

        '選択年月の日付数を計算
        If selectMonth.Year = Now.Year AndAlso selectMonth.Month = Now.Month Then
            '現在月の場合、当日までの期間を計算する
            DayCount = Now.Day
        Else
            '選択年月が現在年月と異なっていた場合、選択年月の全日を計算する
            DayCount = Date.DaysInMonth(selectMonth.Year, selectMonth.Month)
        End If

        'レポートに各日付と曜日をセット
        For selectDay = 1 To DayCount
            ' Day n is written n-1 rows below row 8, so day 31 lands on row 38, just above the
            ' row-39 totals.
            cReport.Cell("B8", 0, selectDay - 1).Value = selectDay
            cReport.Cell("C8", 0, selectDay - 1).Value =
                WeekdayName(Weekday(DateAdd(DateInterval.Day, selectDay - 1, selectMonth)), False,
                            FirstDayOfWeek.System).Substring(0, 1)
            ' The first character of the weekday name is tested; days whose name starts with 日 get
            ' red number and name cells.
            If WeekdayName(Weekday(DateAdd(DateInterval.Day, selectDay - 1, selectMonth)), False,
                FirstDayOfWeek.System).Substring(0, 1) = "日" Then
                cReport.Cell("B8", 0, selectDay - 1).Attr.FontColor2 = xlColor.Red
                cReport.Cell("C8", 0, selectDay - 1).Attr.FontColor2 = xlColor.Red
            End If
        Next

        ' setDailyData depends on SatuSyokeihi, TukiSyokeihi and DayCount having been set above,
        ' so this call must stay after them.
        Call setDailyData(cReport)

        cReport.Page.Next(True)
        cReport.Page.[End]()

    End Sub

    Private Sub setDailyData(ByVal cReport)

        Dim readStr As String
        Dim goodsData As DataSet

        '**商品発送分****************************************************************************
        '選択年月の発送日の商品データ配列を作成
        readStr = "SELECT * FROM goods WHERE (((PurchaseDay) >= #" & datStartDate & "# And (PurchaseDay) < #" & datEndDate & "#))"
        ' Rows 0 to DayCount, with row 0 unused so the row index equals the day of month. Columns:
        ' 0 sales, 1 profit after fees, 2 units sold, 3 purchase cost, 4 flat per-book expenses.
        Dim goodsDailyDataList(DayCount, 4) As Integer
        Dim totalSalesSum As Integer
        Dim totalProfitSum As Integer
        Dim totalSyuppinSum As Integer
        Dim totalPurchasePriceSum As Integer
        Dim totalSatuSyokeihiSum As Integer
        Dim totalTukiSyokeihiSum As Integer

        goodsData = ReadDB(readStr, "goods")
        If Not IsNothing(goodsData) Then

            '売上・経費計算
            Dim GoodsResultList = New List(Of Goods)
            For Each Row As DataRow In goodsData.Tables(0).Rows
                Dim GoodsResultRecord As New Goods(Row)
                GoodsResultList.Add(GoodsResultRecord)
            Next

            For Each goodsRecord As Goods In GoodsResultList

                Dim selectDay As Integer
                ' Only the day number is used, because the query already keeps PurchaseDay inside
                ' the selected month.
                selectDay = goodsRecord.PurchaseDay.Day
                '売上
                goodsDailyDataList(selectDay, 0) += goodsRecord.SalesPrice * goodsRecord.SalesCount
                '利益
                'FBAの場合は販売手数料を15％と仮定。
                If goodsRecord.isFBA Then
                    ' Example: SalesPrice 1000, Seiyakuryo 80, SalesCount 2 gives (850 - 80) * 2 =
                    ' 1540.
                    goodsDailyDataList(selectDay, 1) += (CInt(goodsRecord.SalesPrice * 0.85) - goodsRecord.Seiyakuryo) * goodsRecord.SalesCount
                Else
                    '通常販売の場合
                    If (datStartDate < CDate("2017/11/1")) Then
                        ' Before the cutoff the shipping charge is added after the 0.85 factor.
                        ' Example: SalesPrice 1000, Seiyakuryo 80, Haisouryou 350 gives 850 - 80 +
                        ' 350 = 1120 per unit.
                        goodsDailyDataList(selectDay, 1) += (CInt(goodsRecord.SalesPrice * 0.85) - goodsRecord.Seiyakuryo + goodsRecord.Haisouryou) * goodsRecord.SalesCount
                    Else
                        ' From the cutoff on, shipping is inside the 0.85 factor. With the same
                        ' numbers, CInt(1350 * 0.85) = CInt(1147.5) = 1148 (CInt rounds halves to
                        ' even), minus 80 gives 1068 per unit.
                        goodsDailyDataList(selectDay, 1) += (CInt((goodsRecord.SalesPrice + goodsRecord.Haisouryou) * 0.85) - goodsRecord.Seiyakuryo) * goodsRecord.SalesCount
                    End If
                End If


                goodsDailyDataList(selectDay, 2) += goodsRecord.SalesCount
                '仕入れ
                goodsDailyDataList(selectDay, 3) += goodsRecord.PurchasePrice * goodsRecord.SyuppinCount
                '一冊あたり経費(FBA分は除く）
                If Not goodsRecord.isFBA Then
                    ' Added once per non-FBA record, not multiplied by SalesCount.
                    goodsDailyDataList(selectDay, 4) += SatuSyokeihi
                End If
            Next

            '諸経費データをレポートに反映
            For selectDay = 1 To goodsDailyDataList.GetLength(0) - 1
                ' GetLength(0) - 1 equals DayCount, so the loop writes each day from 1 to
                ' DayCount, including days with no sales as 0.
                cReport.Cell("D8", 0, selectDay - 1).Value = goodsDailyDataList(selectDay, 0)
                totalSalesSum += goodsDailyDataList(selectDay, 0)
                cReport.Cell("E8", 0, selectDay - 1).Value = goodsDailyDataList(selectDay, 1)
                totalProfitSum += goodsDailyDataList(selectDay, 1)
                cReport.Cell("F8", 0, selectDay - 1).Value = goodsDailyDataList(selectDay, 2)
                totalSyuppinSum += goodsDailyDataList(selectDay, 2)
                cReport.Cell("G8", 0, selectDay - 1).Value = goodsDailyDataList(selectDay, 3)
                totalPurchasePriceSum += goodsDailyDataList(selectDay, 3)
                cReport.Cell("H8", 0, selectDay - 1).Value = goodsDailyDataList(selectDay, 4)
                totalSatuSyokeihiSum += goodsDailyDataList(selectDay, 4)
                cReport.Cell("I8", 0, selectDay - 1).Value = _
                    goodsDailyDataList(selectDay, 1) - goodsDailyDataList(selectDay, 3) - goodsDailyDataList(selectDay, 4)
                ' Example: day totals of profit 3000, purchase 1200 and expenses 200 add 1600
                ' here.
                totalTukiSyokeihiSum += goodsDailyDataList(selectDay, 1) _
                    - goodsDailyDataList(selectDay, 3) - goodsDailyDataList(selectDay, 4)
            Next

            '合計セット
            cReport.Cell("D39").Value = totalSalesSum
            cReport.Cell("E39").Value = totalProfitSum
            cReport.Cell("F39").Value = totalSyuppinSum
            cReport.Cell("G39").Value = totalPurchasePriceSum
            cReport.Cell("H39").Value = totalSatuSyokeihiSum
            cReport.Cell("I39").Value = totalTukiSyokeihiSum

            '一日平均売上
            cReport.Cell("D47").Value = "\" & (totalSalesSum / DayCount).ToString("#,###.00")
            '一日平均発送冊数
            cReport.Cell("D48").Value = (totalSyuppinSum / DayCount).ToString("0.00") & "冊"
            '一冊あたりの平均売上額
            If totalSyuppinSum = 0 Then totalSyuppinSum = 1
            ' The divisor is forced to 1 when nothing sold, so the average becomes sales divided
            ' by 1 instead of failing.
            cReport.Cell("D49").Value = "\" & (totalSalesSum / totalSyuppinSum).ToString("#,###.00")
            '月間純利益
            cReport.Cell("K42").Value = "\" & (totalTukiSyokeihiSum - TukiSyokeihi).ToString("#,###")
            '純利益率
            If totalSalesSum = 0 Then totalSalesSum = 1
            ' Net profit is column I's total minus the monthly expenses. Example: 50000 - 30000 =
            ' 20000 on sales of 200000 gives 20000 * 100 / 200000 = "10.00%"; zero sales are
            ' treated as 1.
            cReport.Cell("K45").Value = ((totalTukiSyokeihiSum - TukiSyokeihi) * 100 / totalSalesSum).ToString("0.00") & "%"


        Else
            'goodsDataがない場合
            totalSalesSum = 0
            ' With no shipped goods the averages divide 0 by DayCount, and net profit is just
            ' minus TukiSyokeihi.
            totalSyuppinSum = 0
            totalTukiSyokeihiSum = 0
            '一日平均売上(0)
            cReport.Cell("D47").Value = "\" & (totalSalesSum / DayCount).ToString("0.00")
            '一日平均発送冊数(0)
            cReport.Cell("D48").Value = (totalSyuppinSum / DayCount).ToString("0.00") & "冊"
            '一冊あたりの平均売上額(0)
            cReport.Cell("D49").Value = "\0.00"
            '月間純利益(0)
            cReport.Cell("K42").Value = "\" & (totalTukiSyokeihiSum - TukiSyokeihi).ToString("#,###")
            '純利益率(0)
            cReport.Cell("K45").Value = "0.00%"

        End If

        '**ストアポイント分****************************************************************************
        '選択年月の掲載日の商品データ配列を作成
        readStr = "SELECT * FROM goods WHERE (((ExhibitDate) >= #" & datStartDate & "# And (ExhibitDate) < #" & datEndDate & "#))"
        ' Second pass: the same table, now grouped by ExhibitDate, counts what was listed each
        ' day.
        Dim advertResultList = New List(Of Goods)

        goodsData = ReadDB(readStr, "goods")
        Dim journalCountTotal = 0
        Dim journalPriceTotal = 0
        Dim totalSalesPriceDiffSum As Integer
        ' Same day-indexed layout as goodsDailyDataList: column 0 listed units, column 1 their
        ' purchase cost.
        Dim goodsDailyDataList2(DayCount, 1) As Integer
        If Not IsNothing(goodsData) Then


            '売上・経費計算
            For Each Row As DataRow In goodsData.Tables(0).Rows
                Dim AdvertResultRecord As New Goods(Row)
                advertResultList.Add(AdvertResultRecord)
            Next

            For Each goodsRecord As Goods In advertResultList
                Dim selectDay As Integer
                ' The day of ExhibitDate is the row, since the query limits ExhibitDate to the
                ' selected month.
                selectDay = goodsRecord.ExhibitDate.Day
                goodsDailyDataList2(selectDay, 0) += goodsRecord.SyuppinCount
                goodsDailyDataList2(selectDay, 1) += goodsRecord.PurchasePrice * goodsRecord.SyuppinCount
            Next

            '売上・支出・利益テキストセット
            For selectDay = 1 To goodsDailyDataList2.GetLength(0) - 1

                cReport.Cell("K8", 0, selectDay - 1).Value = goodsDailyDataList2(selectDay, 0)
                journalCountTotal += goodsDailyDataList2(selectDay, 0)
                cReport.Cell("L8", 0, selectDay - 1).Value = goodsDailyDataList2(selectDay, 1)
                journalPriceTotal += goodsDailyDataList2(selectDay, 1)
                ' Column M is a running total, not a daily value: listed minus sold, summed from
                ' day 1. Example: day 1 lists 5 and sells 2 giving 3; day 2 lists 0 and sells 1
                ' giving 2. It reads column 2 of the first array, so the PurchaseDay pass must run
                ' first.
                totalSalesPriceDiffSum += goodsDailyDataList2(selectDay, 0) - goodsDailyDataList(selectDay, 2)
                cReport.Cell("M8", 0, selectDay - 1).Value = totalSalesPriceDiffSum

            Next

            '合計セット
            cReport.Cell("K39").Value = journalCountTotal
            cReport.Cell("L39").Value = journalPriceTotal
            ' K48 then gets units sold * 100 / units listed; example: 30 sold of 120 listed shows
            ' "25.00%".
            cReport.Cell("M39").Value = totalSalesPriceDiffSum

            'ジャーナル率
            cReport.Cell("K48").Value = (totalSyuppinSum * 100 / journalCountTotal).ToString("0.00") & "%"

        Else
            'goodsDataがない場合
            If goodsDailyDataList.GetLength(0) > 0 Then
                ' goodsDailyDataList still exists here even if the first query returned nothing,
                ' in which case its cells are all 0 and column M stays at 0.
                For selectDay = 1 To goodsDailyDataList.GetLength(0) - 1
                    cReport.Cell("K8", 0, selectDay - 1).Value = 0
                    cReport.Cell("L8", 0, selectDay - 1).Value = 0
                    totalSalesPriceDiffSum += 0 - goodsDailyDataList(selectDay, 2)
                    cReport.Cell("M8", 0, selectDay - 1).Value = totalSalesPriceDiffSum
                Next
                '合計セット
                cReport.Cell("K39").Value = 0
                cReport.Cell("L39").Value = 0
                cReport.Cell("M39").Value = totalSalesPriceDiffSum

                'ジャーナル率
                If totalSyuppinSum = 0 Then
                    ' Nothing was listed, so the rate has no divisor: it shows 0.00% when nothing
                    ' sold either, and ∞ when something did.
                    cReport.Cell("K48").Value = "0.00%"
                Else
                    cReport.Cell("K48").Value = "∞"
                End If
            End If

        End If


    End Sub

    Private Sub setCombo()

        Dim minDate As Date
        Dim maxDate As Date

        '最古年月の検索
        If Parameters.MonthlyReportFirstDay <> Nothing Then
            '初回起動ではない場合、設定から最初の年月を取得
            minDate = Parameters.MonthlyReportFirstDay
            maxDate = Now
        Else
            '初回起動の場合、最初のデータの日付を取得して設定
            Dim readStr As String = "SELECT Min(goods.ExhibitDate) AS ExhibitMin FROM(goods)"
            Dim goodsData As DataSet = ReadDB(readStr, "goods")
            ' If the query fails or the table is empty, minDate and maxDate stay at Date's default
            ' value, so the list gets a single month and that default is saved as the first month.
            If Not goodsData Is Nothing Then
                If Not IsDBNull(goodsData.Tables(0).Rows(0).Item(0)) Then
                    maxDate = Now
                    minDate = goodsData.Tables(0).Rows(0).Item(0)
                End If
            End If
            ' Saved so later loads skip the query and start the list from this month.
            Parameters.MonthlyReportFirstDay = minDate
        End If

        '年月一覧を選択コンボにセット
        For i As Integer = DateDiff(DateInterval.Month, minDate, maxDate) To 0 Step -1
            ' Months are added newest first. Example: minDate 2015/4/20 and today 2015/6/3 give
            ' DateDiff 2, so the items are 2015年06月, 2015年05月, 2015年04月.
            Dim tmpDate As Date = DateAdd(DateInterval.Month, i, minDate)
            cmbMonth.Items.Add(tmpDate.ToString("yyyy年MM月"))
        Next
        ' Selecting item 0, the latest month, raises SelectedIndexChanged, which sets the dates
        ' the report uses.
        cmbMonth.SelectedItem = cmbMonth.Items(0)

    End Sub

    Private Sub cmbMonth_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbMonth.SelectedIndexChanged
        ' DateValue reads the yyyy年MM月 text that setCombo added; the resulting day-one date
        ' becomes both selectMonth and the range start used in the queries.
        selectMonth = DateValue(cmbMonth.SelectedItem)
        datStartDate = selectMonth
        ' The end is the first day of the next month, built as text and converted to Date.
        ' Example: 2015/12 gives "2016/1/1", and the queries use < so that day is excluded.
        datEndDate = DateAdd(DateInterval.Month, 1, datStartDate).Year & "/" & DateAdd(DateInterval.Month, 1, datStartDate).Month & "/" & 1
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try

            Me.Close()

        Catch ex As Exception
            MsgBox(ex.ToString)
            ErrorLog(ex.ToString, False)
        End Try
    End Sub

    Private Sub TextBoxChanged(sender As Object, e As EventArgs) Handles _
        txtKompo.TextChanged, txtSouryou.TextChanged,
        txtAMP.TextChanged,
    txtKeitai.TextChanged, txtKotu.TextChanged, txtTool.TextChanged, txtJinken.TextChanged, txtSonota.TextChanged

        ' Setting Text here raises TextChanged again, so the shortened text is rechecked. In that
        ' recheck the caret is at 0, and the last character is taken out. Values such as "1.5"
        ' pass, and CInt later rounds them.
        If Not IsNumeric(CType(sender, TextBox).Text) And CType(sender, TextBox).Text <> "" Then
            ' Removes the character just before the caret. Example: typing "a" between the digits
            ' of "12" leaves "1a2" with the caret at 2, so index 1 is removed and "12" comes back.
            CType(sender, TextBox).Text = CType(sender, TextBox).Text.Remove(If(CType(sender, TextBox).SelectionStart > 0, CType(sender, TextBox).SelectionStart, CType(sender, TextBox).Text.Length) - 1, 1)
            ' The caret is moved to the end after the text is reset.
            CType(sender, TextBox).SelectionStart = CType(sender, TextBox).Text.Length
        End If

    End Sub


    Private Sub startPrint()

        Dim asm As System.Reflection.Assembly
        'フォームを開く
        If (previewForm IsNot Nothing) AndAlso (previewForm.Visible) Then
            ' A preview still on screen is cleared and reused rather than opened again.
            previewForm.Clear()
        End If

        asm = System.Reflection.Assembly.GetExecutingAssembly()

        '帳票設定
        CellReport1.FileName = SymerenFolder & "\SymerenReport.xls"

        ' The template file name must be set before Start and File open it for writing.
        CellReport1.Report.Start(ReportMode.Speed)
        CellReport1.Report.File()

    End Sub

    Private Sub endPrint(ByVal PrintMode As Boolean)

        ' Closes the report so CellReport1.Document holds the finished pages for the preview.
        CellReport1.Report.End()

        If PrintMode = False Then
            If (previewForm Is Nothing) OrElse (previewForm.Visible = False) Then
                ' A new preview is made only when none exists or the old one has been hidden.
                previewForm = New frmPreview
            End If
            previewForm.ViewZoom = CShort(-2) '横幅いっぱい
            previewForm.Document = CellReport1.Document
            previewForm.Show()
        Else
            CellReport1.Report.PrintOut()
        End If

    End Sub

    Public Shared Sub prMonthlyReportFormat(ByVal cReport)

        ' Shared and stateless, so it can run on any report passed in after its page has started.
        cReport.Page.Attr.Center = PageCenter.Horizontal

    End Sub
End Class
End Namespace
