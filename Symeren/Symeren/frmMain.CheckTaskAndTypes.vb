' Throttles and serialises recurring jobs and runs a background command loop for the main form.
' Both CheckReportExecCondition and CheckTask use processingDic as a per-key running flag: 0 means
' idle and 1 means running. A key is claimed atomically through TryUpdate or TryAdd, so two
' threads cannot both start the same job. CheckReportExecCondition also keeps the last start time
' per key in lastExecTimeDic to enforce a minimum interval between runs. The nested classes are
' data holders, and QuatetiaFileNaiyo validates one split record field by field.
Imports System.Threading
Imports System.Drawing.Printing
Imports VBReport.Document.v10
Imports System.Web
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports System.Collections.Concurrent
Imports IWshRuntimeLibrary

Namespace Symeren
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the keyword's running flag was claimed and its interval has elapsed.
    ''' On True the flag is left at 1, and on the interval-not-elapsed path it is released through
    ''' SetProcessingFinised.
    ''' </summary>
    Public Function CheckReportExecCondition(keyword As String) As Boolean
        ' Interval in seconds: 1920 by default, and 45 for the shipping report keyword.
        Dim intveral = 1920
        If "GET_ORDER_REPORT_DATA_SHIPPING".Equals(keyword) Then
            intveral = 45
        End If
        '初回の場合は通過する
        Dim flg As Integer = 0
        'ついでに稼働中変更
        If Me.processingDic.TryGetValue(keyword, flg) Then
            If flg = 0 Then
                ' TryUpdate swaps 0 to 1 only if the value is still 0, so a False result means
                ' another thread claimed the key between the read and this call.
                If Not Me.processingDic.TryUpdate(keyword, 1, 0) Then
                    Call UtilSymeren.ErrorLog("[" & keyword & "] 他で稼働中", True)
                    Return False
                End If
                Call UtilSymeren.ErrorLog("[" & keyword & "] 稼働中に変更", True)
            Else
                Call UtilSymeren.ErrorLog("[" & keyword & "] 他で稼働中", True)
                Return False
            End If
        Else
            ' The key was absent, so a failed add means another thread inserted it concurrently.
            If Not Me.processingDic.TryAdd(keyword, 1) Then
                Call UtilSymeren.ErrorLog("[" & keyword & "] 他で稼働中", True)
                Return False
            End If
            Call UtilSymeren.ErrorLog("[" & keyword & "] 稼働中で追加", True)
        End If

        '実行時刻確認
        Dim lastExecDate As DateTime
        If Me.lastExecTimeDic.TryGetValue(keyword, lastExecDate) Then
            'previous resultがあった場合
            Dim resultFlg As Integer = 0
            Dim tempDate As DateTime = DateTime.Now
            '指定秒数経過していたら実行する
            tempDate = tempDate.AddSeconds(-intveral)
            ' For example, with the last run at 10:00:00 and an interval of 45, a call at 10:00:30
            ' compares 09:59:45 and gets a negative result, so it waits. A call at 10:00:46
            ' compares 10:00:01 and gets a positive result, so it runs. Exactly 45 seconds
            ' compares equal and does not run.
            resultFlg = tempDate.CompareTo(lastExecDate)
            If resultFlg > 0 Then
                '実行する場合は時刻更新して実行
                Me.lastExecTimeDic.TryUpdate(keyword, DateTime.Now, lastExecDate)
                Call UtilSymeren.ErrorLog("[" & keyword & "] Nowで更新", True)
                Return True
            Else
                'もし途中で手動実行などで変更された場合（結果の取得に失敗など）のための対策
                'ここで 稼働中フラグ の下げ下ろしをしておく
                SetProcessingFinised(keyword)
                Call UtilSymeren.ErrorLog("[" & keyword & "] 稼働中フラグ取り消し済み、次の時刻まで待機必要 " & lastExecDate.AddSeconds(intveral).ToString, True)
                Return False
            End If
        Else
            ' The first call for a keyword always passes and records the current time as its
            ' baseline.
            Me.lastExecTimeDic.TryAdd(keyword, DateTime.Now)
            Call UtilSymeren.ErrorLog("[" & keyword & "] Nowで登録", True)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Polls threadQueue once per second and dispatches commands until THREAD_CMD_QUIT arrives.
    ''' Each upload-status command starts setUploadError on its own thread when that command's
    ''' running flag is idle.
    ''' </summary>
    Private Sub CheckTask()
        Dim cmdStr As String = String.Empty
        Dim processingFlg As Integer = 0
        Call UtilSymeren.ErrorLog("Thread CheckTask() start", True)
        Do
            Dim execFlg As Boolean = False
            ' IsEmpty is checked before TryDequeue, and only a successful dequeue fills cmdStr.
            If Me.threadQueue.IsEmpty() = False AndAlso Me.threadQueue.TryDequeue(cmdStr) Then
                'queue に要素があった場合 処理 TryDequeue を繰り返す
                Select Case cmdStr
                    Case THREAD_CMD_UPLOADSTATUS
                        If Me.processingDic.TryGetValue(cmdStr, processingFlg) Then

                            If processingFlg = 0 Then
                                ' This uses the same 0/1 running-flag convention as
                                ' CheckReportExecCondition, keyed by the command string.
                                Me.processingDic.TryUpdate(cmdStr, 1, 0)
                                execFlg = True
                            Else
                                execFlg = False
                            End If
                        Else
                            Me.processingDic.TryAdd(cmdStr, 1)
                            execFlg = True

                        End If
                        If execFlg Then
                            execFlg = False
                            ' A fresh thread is created per accepted command, so this loop keeps
                            ' polling while the upload work runs.
                            Dim t As New Threading.Thread(AddressOf setUploadError)
                            t.Start()
                        End If

                    ' Leaving the loop ends this thread after the final log line. Any commands
                    ' still queued are not processed.
                    Case THREAD_CMD_QUIT
                        Exit Do
                    Case Else
                        Call UtilSymeren.ErrorLog("Thread CheckTask() unknown cmd received. cmd:" & cmdStr, True)
                End Select
            Else
                ' An empty queue, or a failed dequeue, waits one second before polling again.
                Thread.Sleep(1000)
            End If
        Loop
        Call UtilSymeren.ErrorLog("Thread CheckTask() end", True)
    End Sub

    Public Class SymerenTusin
        Public Title As String
        Public UpdateDate As DateTime
        Public link As String
        Public creator As String
    End Class

    ''' <summary>
    ''' Built from one record already split into a string array. Elements 0 to 19 are read by
    ''' position and any further elements are ignored.
    ''' </summary>
    Public Class QuatetiaFileNaiyo
        Public Title As String
        Public SKU As String
        Public ExhibitDate As DateTime      '出品日時
        Public PurchasePrice As Integer     '仕入額
        Public CurrentPrice As Integer      '現在の販売価格
        Public ExhibitPrice As Integer      '出品時の販売価格
        Public ExhibitRanking As Integer    '出品時のSalesRank
        Public CurrentRanking As Integer    '現在のSalesRank
        Public ItemCondition As Integer     '商品のコンディション
        Public ItemNote As String         '商品のコメント
        Public ProductId As String          '商品のコード 496等
        Public WillShipInternationally As Integer    '交差広告（0ならしない）
        Public ProductIdType As Integer       '商品のコードタイプ
        Public NotPriceChange As Boolean      '価格変動しない にチェック（リピート出品用）
        Public PriceUpDate As DateTime        '価格見直し日時（リピート出品用）
        Public LowPrice As Integer            '最低 （リピート出品用）
        Public HighPrice As Integer           '最高 （リピート出品用）
        Public Yobi As String               '予備
        Public Quantity As Integer          '数量（再出品予定）
        Public Media As String              '入力元がリピート出品の場合、Amazon他のシステムから消した場合CSVに追加
        '次のコンストラクタは１行追加してあるが書き込まない。
        Public Sub New(item As String())
            ' Fewer than 20 elements is rejected before any indexing, so the fixed indices below
            ' cannot go out of range.
            If item.Length < 20 Then
                Throw New ApplicationException("疾風出品ファイルの要素数が足りません。")
            End If
            Me.Title = item(0)
            Me.SKU = item(1)
            Me.ExhibitDate = CDate(item(2))
            ' Each numeric field is checked with IsNumeric and reports its index on failure. A
            ' numeric value outside Integer range still makes CInt throw OverflowException, and a
            ' fractional value such as "12.5" is rounded by CInt to 12.
            If IsNumeric(item(3)) Then
                Me.PurchasePrice = CInt(item(3))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(3)番")
            End If
            If IsNumeric(item(4)) Then
                Me.CurrentPrice = CInt(item(4))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(4)番")
            End If
            If IsNumeric(item(5)) Then
                Me.ExhibitPrice = CInt(item(5))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(5)番")
            End If
            If IsNumeric(item(6)) Then
                Me.ExhibitRanking = CInt(item(6))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(6)番")
            End If
            If IsNumeric(item(7)) Then
                Me.CurrentRanking = CInt(item(7))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(7)番")
            End If
            If IsNumeric(item(8)) Then
                Me.ItemCondition = CInt(item(8))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(8)番")
            End If
            Me.ItemNote = item(9)
            Me.ProductId = item(10)
            If IsNumeric(item(11)) Then
                Me.WillShipInternationally = CInt(item(11))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(11)番")
            End If
            If IsNumeric(item(12)) Then
                Me.ProductIdType = CInt(item(12))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(12)番")
            End If
            ' CBool and CDate have no pre-check, so an unconvertible value raises
            ' InvalidCastException instead of ApplicationException.
            Me.NotPriceChange = CBool(item(13))
            Me.PriceUpDate = CDate(item(14))
            If IsNumeric(item(15)) Then
                Me.LowPrice = CInt(item(15))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(15)番")
            End If
            If IsNumeric(item(16)) Then
                Me.HighPrice = CInt(item(16))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(16)番")
            End If
            Dim rep As String = item(17)
            ' In this field "@" stands for a line break, so "a@b" becomes "a", CRLF, "b".
            Me.Yobi = Replace(rep, "@", vbCrLf)
            If IsNumeric(item(18)) Then
                Me.Quantity = CInt(item(18))
            Else
                Throw New ApplicationException("疾風出品ファイルの形式が違います。配列(18)番")
            End If
            Me.Media = item(19)
        End Sub

    End Class

    ''' <summary>
    ''' Delegate signatures for marshalling text, label updates and the upload-status form call.
    ''' </summary>
    Public Delegate Sub SetTextCallback(text As String)
    Public Delegate Sub setLabelCallback(obj As Object, Ctrl As Object)
    Public Delegate Sub showMWSUploadStatusFrmDeligate()

End Class
End Namespace
