' Holds the application's shared settings and helpers for the local Access (Jet) database:
' counters and constants, a timestamped backup routine for output files, and checks that the goods
' table can still be read. When the main database appears damaged, MDB_ZendataOutput compacts a
' copy into a BreakTemp folder, points dbBreakConnection at that copy and calls
' MDB_Break_AllDataOutput, which reads every goods row through MDB_Break_ReadDB and writes a
' tab-separated sheet to the desktop. MDB_Check, MDB_Check100 and MDB_Break_ReadDB all lock on
' objLock, so only one of them touches a shared adapter at a time. Every member is Shared, and the
' private constructor keeps the class from being instantiated from outside.
Imports System.Data.OleDb
Imports System
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.InteropServices


Namespace Symeren
    Partial Public Class UtilSymeren


        ''' <summary>
        ''' Shared event with no instance behind it, so subscribers stay attached for the life of
        ''' the process unless they remove their handlers.
        ''' </summary>
        Public Shared Event Message As EventHandler

        Public Shared SymerenFolder As String
        Public Shared SellerID As String
        Public Shared PasswordID As String
        Public Shared SystemName As Integer
        Public Shared StartTime As Date
        Public Shared isSelvotroSyuppinTool As Boolean
        Public Shared RemoteSessionID As Integer
        Public Shared SpApiOAuthFlag As Boolean
        Public Shared SpApiRefreshToken As String
        Public Shared Mk2Status As Integer
        Public Shared MyPassword As String
        ''' <summary>
        ''' One current-quota field per request kind; each has a matching recovery-time constant and
        ''' a private previous-request time further down, all keyed by the same request name.
        ''' </summary>
        Public Shared nowLowestOfferListingQuota As Integer
        Public Shared nowCompetitivePricingQuota As Integer
        Public Shared nowListMatchingProductsQuota As Integer
        Public Shared nowGetMatchingProductForIdQuota As Integer
        Public Const LowestOfferListingRecoveryTime As Integer = 2
        Public Const CompetitivePricingRecoveryTime As Integer = 2
        Public Const ListMatchingProductsRecoveryTime As Integer = 5
        Public Const GetMatchingProductForIdRecoveryTime As Integer = 1
        ''' <summary>
        ''' Upper bound for the per-request quota counters above.
        ''' </summary>
        Public Const MaxRequestQuota As Integer = 20
        ''' <summary>
        ''' Numbers the four request kinds whose quota fields and recovery constants share these
        ''' names.
        ''' </summary>
        Public Const LowestOfferListing As Integer = 1
        Public Const CompetitivePricing As Integer = 2
        Public Const ListMatchingProducts As Integer = 3
        Public Const GetMatchingProductForId As Integer = 4
        Public Const Tuika_Henkou_Sakujo As Integer = 1
        Public Const Henkou_Sakujo As Integer = 2
        Public Const Sakujo_Tikan As Integer = 3
        Public Const FBA As Integer = 14
        Public Const FBA2016 As Integer = 18
        Public Const MaxFree100 As Integer = 100
        Public Shared ZIPURL As String
        Public Shared OldStartPGName As String
        ''' <summary>
        ''' Subfolder names under SymerenFolder that can be passed to FileBackup as TargetFolder.
        ''' </summary>
        Public Const ENTRYGOODS_BACKUP_FOLDER As String = "EntryGoods_Log"
        Public Const PRICECHANGE_BACKUP_FOLDER As String = "PriceChange_Log"
        Public Const EXCELUPLOAD_BACKUP_FOLDER As String = "ExcelUpload_Log"
        Public Const UPLOADTEMP_BACKUP_FOLDER As String = "UploadTemp_Log"
        Public Const SYUKATUTI_BACKUP_FOLDER As String = "SyukaTuti_Log"
        Public Const REPORT_BACKUP_FOLDER As String = "Report"
        Public Const BACKUP_FOLDER As String = "BackUp"
        Public Const DOWNLOADORDER_BACKUP_FOLDER As String = "DownloadOrder_Log"
        ''' <summary>
        ''' FileBackup keeps at most this many files in a backup folder and deletes the oldest
        ''' beyond it.
        ''' </summary>
        Public Const BACKUP_FILE_MAX_COUNT As Integer = 500
        Public Const SymerenReportName As String = "SymerenReport.xls"
        Public Const RefTokenMassage As String = "リフレッシュトークンが期限切れとなります。せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。"
        Public Const Pause_PriceCngMsg As String = "リフレッシュトークンの有効期限切れ、またはAmazon障害の可能性があります。リフレッシュトークンの再取得は、せど楽通信「せど楽MK-Ⅱ、Proリフレッシュトークン再取得について」を参考にご対応ください。Amazon障害の可能性がある場合は、しばらくしてからお試しください。"
        Public Const PRINT_MARGIN_RIGHT As Integer = 20

#Region "Win APIで再起動"
        ''' <summary>
        ''' Access rights OpenProcessToken needs so the token can be both queried and have its
        ''' privileges changed.
        ''' </summary>
        Private Const TOKEN_ADJUST_PRIVILEGES As Integer = &H20
        Private Const TOKEN_QUERY As Integer = &H8
        ''' <summary>
        ''' Attribute value that switches on a privilege in a TOKEN_PRIVILEGES entry passed to
        ''' AdjustTokenPrivileges.
        ''' </summary>
        Private Const SE_PRIVILEGE_ENABLED As Integer = &H2
        ''' <summary>
        ''' A process must enable this privilege in its own token before ExitWindowsEx may shut down
        ''' or restart the machine.
        ''' </summary>
        Private Const SE_SHUTDOWN_NAME As String = "SeShutdownPrivilege"
        Declare Function ExitWindowsEx Lib "user32.dll" (ByVal uFlags As ExitWindows, ByVal dwReason As Integer) As Boolean

        ''' <summary>
        ''' Returns a pseudo-handle for the calling process; OpenProcessToken accepts it and it does
        ''' not need to be closed.
        ''' </summary>
        <DllImport("kernel32.dll", EntryPoint:="GetCurrentProcess")>
        Private Shared Function GetCurrentProcess() As IntPtr
        End Function

        Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As IntPtr) As Boolean
        ''' <summary>
        ''' The privilege LUID is a 64-bit value, so a ByRef Long receives it directly.
        ''' </summary>
        Declare Auto Function LookupPrivilegeValue Lib "advapi32.dll" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As Long) As Boolean
        ''' <summary>
        ''' Enables the privilege described in NewState on the token; both previous-state pointers
        ''' may be zero when the old state is not needed.
        ''' </summary>
        Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByVal PreviousState As IntPtr, ByVal ReturnLength As IntPtr) As Boolean

#End Region

#Region "メールユーティリティ"
        <CLSCompliant(False)>
        Public Shared SendMailKeitaiList As List(Of CoreComponent.Mail.SendMailInfo)
#End Region

#Region "ライセンス認証関係"

        Public Shared TokenErrorStartTime As Date

#End Region


#Region "Default"
        Private Shared Days As Integer

        Private Shared FBAOrdertotal As Integer
        Private Shared isFinishGetOrder As Boolean
        Public Shared isGetOrderFBACancel As Boolean
        Public Shared FBAOrderTimeout As Integer

#End Region

        ''' <summary>
        ''' Read once when the type is first used, so versionInformation reflects the OS version at
        ''' start-up.
        ''' </summary>
        Public Shared OSver As Version = Environment.OSVersion.Version
        Public Shared versionInformation As String = String.Format("メジャー バージョン : {0}, マイナー バージョン : {1}", OSver.Major, OSver.Minor)
        Public Shared PerCnts(0) As PerformanceCounter
        ''' <summary>
        ''' Shared connection and adapter used by MDB_Check and MDB_Check100; callers must hold
        ''' objLock while they swap the adapter's SelectCommand.
        ''' </summary>
        Public Shared myConnection As New OleDbConnection()
        Public Shared myAdapter As New OleDbDataAdapter()
        Public Shared myCmd As New OleDbCommand()
        ''' <summary>
        ''' Serialises every database read in this class, including reads on the break connection,
        ''' so one lock covers both databases.
        ''' </summary>
        Public Shared objLock As Object = New Object()
        Public Shared SaitekikaKankakuMin As Integer = 120
        Public Shared isNewVersion As Boolean = False
        Public Shared isMWSErrorMsg As Boolean = False
        Public Shared isTIMEErrorMsg As Boolean = False
        Public Shared MarketplaceId As String = "A1VC38T7YXB528"
        Public Shared awsAccessKeyId As String = "YOUR_AWS_ACCESS_KEY_ID"
        Public Shared awsSecretAccessKey As String = "YOUR_AWS_SECRET_ACCESS_KEY"
        Public Shared MWSAuthToken As String = ""
        Private Shared preLowestOfferListingRequestTime As Date = Now
        Private Shared preCompetitivePricingRequestTime As Date = Now
        Private Shared preListMatchingProductsRequestTime As Date = Now
        Private Shared preGetMatchingProductForIdRequestTime As Date = Now
        ''' <summary>
        ''' Separate lock object from objLock, so waiting on it never blocks the database readers
        ''' above.
        ''' </summary>
        Private Shared MWSLock As Object = New Object()
        Public Shared SyuppinLimitList As New List(Of String)
        Public Shared SouryouAmazon As Integer = 0
        Public Shared SouryouBook As Integer = 257
        Public Shared SouryouMusic As Integer = 350
        Public Shared SouryouDVD As Integer = 350
        Public Shared SouryouVideo As Integer = 391
        Public Shared SouryouOther As Integer = 340
        Public Shared TraceStatus As Integer = 0
        Public Shared SeiyakuryoBook As Integer = 60
        Public Shared SeiyakuryoMusic As Integer = 140
        Public Shared SeiyakuryoDVD As Integer = 140
        Public Shared SeiyakuryoVHS As Integer = 30
        Public Shared SeiyakuryoOther As Integer = 0
        Public Shared ReadOnly PriceForTrackingNo As Integer = 1000
        Public Shared ReadOnly SONOTA As String = "その他"
        Public Shared ReadOnly DELIVERY_YAMATO As Integer = 1
        Public Shared ReadOnly DELIVERY_SASHI As Integer = 2
        Public Shared ReadOnly DELIVERY_YUPACK As Integer = 3
        Public Shared ReadOnly DELIVERY_SAGAWA As Integer = 4
        Public Shared ReadOnly DELIVERY_500 As Integer = 5
        Public Shared ReadOnly DELIVERY_CLICKPOST As Integer = 6
        Public Shared ReadOnly DELIVERY_YUPACKET As Integer = 7
        Public Shared ReadOnly DELIVERY_OTHER1 As Integer = 8
        Public Shared ReadOnly DELIVERY_OTHER2 As Integer = 9
        Public Shared ReadOnly DELIVERY_OTHER3 As Integer = 10
        ''' <summary>
        ''' Same key as DELIVERY_OTHER1, marking where the user-defined "other" carriers (keys 8 to
        ''' 10) start in DeliveryCompany.
        ''' </summary>
        Public Shared ReadOnly DELIVERY_FIRST_OTHER As Integer = 8
        ''' <summary>
        ''' Maps each DELIVERY_ code to its display name; the keys run from 1 to 10 with no gaps.
        ''' </summary>
        Public Shared ReadOnly DeliveryCompany As New Dictionary(Of Integer, String) From {
            {DELIVERY_YAMATO, "クロネコDM便"},
            {DELIVERY_SASHI, "ゆうメール"},
            {DELIVERY_YUPACK, "ゆうパック"},
            {DELIVERY_SAGAWA, "飛脚メール便"},
            {DELIVERY_500, "レターパック"},
            {DELIVERY_CLICKPOST, "クリックポスト"},
            {DELIVERY_YUPACKET, "ゆうパケット"},
            {DELIVERY_OTHER1, "その他1"},
            {DELIVERY_OTHER2, "その他2"},
            {DELIVERY_OTHER3, "その他3"}
        }
        Public Shared ReadOnly CARRIER_YAMATO As String = "ヤマト運輸"
        Public Shared ReadOnly CARRIER_SAGAWA As String = "佐川急便"
        Public Shared ReadOnly CARRIER_JAPANPOST As String = "日本郵便"
        ''' <summary>
        ''' Shares the SONOTA text, so the "other" carrier label and the generic "other" label
        ''' always match.
        ''' </summary>
        Public Shared ReadOnly CARRIER_OTHER As String = SONOTA
        Public Shared ReadOnly MININUM_MAIL_CHECK_INTERVAL As Integer = 30
        Private Shared Key As String = "<ENCRYPTION_KEY>"
        ''' <summary>
        ''' Second connection used only for the compacted copy; MDB_ZendataOutput sets its
        ''' ConnectionString before MDB_Break_ReadDB uses it.
        ''' </summary>
        Public Shared dbBreakConnection As New OleDbConnection()
        Public Shared dbBreakAdapter As New OleDbDataAdapter()
        Public Shared RemoteProgram As String = ""
        Public Shared TokenErrorCount As Integer = 0
        Public Shared isTokenError As Boolean = False

        ''' <summary>
        ''' Private constructor so the class cannot be created with New from outside; everything is
        ''' reached through Shared members.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "Ramメモリへの書き込み・読み込み"
        ''' <summary>
        ''' Next id is the current maximum plus one, for example 42 when the largest SyoriID is 41.
        ''' </summary>
        Private Shared Function getNewSyoriID() As Integer
            Dim SQL As String = "SELECT MAX(SyoriID) FROM Syori"
            Dim Table As String = "Syori"
            Dim ds As DataSet = ReadDBRam(SQL, Table)
            Dim newSyoriID As Integer = 0
            ' MAX over an empty table yields DBNull, which fails IsNumeric, so an empty Syori
            ' table, a null result or a failed read all give 0.
            If ds IsNot Nothing AndAlso ds.Tables(Table) IsNot Nothing AndAlso ds.Tables(Table).Rows.Count > 0 AndAlso IsNumeric(ds.Tables(Table).Rows(0)(0)) Then
                newSyoriID = ds.Tables(Table).Rows(0)(0) + 1
            End If
            Return newSyoriID
        End Function


#End Region

        ''' <summary>
        ''' Writes the main and start program versions and the current time into this user's
        ''' Password row; it does nothing unless PasswordID compares greater than zero.
        ''' </summary>
        Public Shared Sub setVersionRam()
            Try
                If PasswordID > 0 Then

                    ' WriteDBRam's result is treated as failed when negative; a failure is only
                    ' logged, and so is any exception, so callers never see an error.
                    If WriteDBRam("UPDATE Password SET MainVersion='" & Parameters.Version & "', StartVersion='" & Parameters.StartPGVersion & "', LoginTime='" & Now.ToString() & "' WHERE PasswordID='" & PasswordID & "'") < 0 Then
                        ErrorLog("バージョン情報のRamへの書き込みに失敗しました。", False)
                    End If
                End If
            Catch ex As Exception
                ErrorLog(ex.ToString(), False)
            End Try
        End Sub

#Region "Default"
        ''' <summary>
        ''' Returns the Message column of this user's Password row, trimmed, or an empty string when
        ''' there is no id, no row or any exception.
        ''' </summary>
        Public Shared Function GetPassMes() As String
            Dim strMes As String = ""

            Try
                If PasswordID > 0 Then
                    Dim SQL As String = "SELECT * FROM Password WHERE PasswordID='" & PasswordID & "'"
                    Dim Table As String = "Password"
                    Dim ds As DataSet = ReadDBRam(SQL, Table)
                    If ds IsNot Nothing AndAlso ds.Tables(Table).Rows.Count > 0 Then
                        ' If more than one row matches, the loop leaves the Message of the last
                        ' row read.
                        For Each Row As DataRow In ds.Tables(Table).Rows
                            strMes = Row("Message").ToString.Trim
                        Next
                    End If
                End If
            Catch ex As Exception
                ErrorLog(ex.ToString(), False)
                Return ""

            End Try
            Return strMes
        End Function


#End Region

#Region "Default"

        ''' <summary>
        ''' Copies SymerenFolder\MotoFilename into SymerenFolder\TargetFolder under a timestamped
        ''' name and trims the folder to BACKUP_FILE_MAX_COUNT files. It throws if the source file
        ''' is absent, after the folder has already been created.
        ''' </summary>
        Public Shared Sub FileBackup(MotoFilename As String, syurui As String, isFba As Boolean, TargetFolder As String)

            If Not Directory.Exists(SymerenFolder & "\" & TargetFolder) Then
                Directory.CreateDirectory(SymerenFolder & "\" & TargetFolder)
            End If
            ' The timestamp leads the name and its fields run from year down to second with zero
            ' padding, so sorting names as text also sorts them by time.
            Dim saveFile As String = Format(Now, "yyyy-MM-dd_HH-mm-ss")
            If syurui <> "" Then
                saveFile = saveFile & "_" & syurui
            End If
            If isFba Then
                saveFile = saveFile & "_FBA_" & MotoFilename
            Else
                saveFile = saveFile & "_" & MotoFilename
            End If

            ' The copy overwrites an existing backup of the same name, so two calls in the same
            ' second with the same syurui and flag keep only the later copy.
            If File.Exists(SymerenFolder & "\" & MotoFilename) Then
                File.Copy(SymerenFolder & "\" & MotoFilename, SymerenFolder & "\" & TargetFolder & "\" & saveFile, True)

            Else
                Throw New ApplicationException("出品ファイルが存在しません。")
            End If

            ' Only the newest BACKUP_FILE_MAX_COUNT names survive: after sorting ascending and
            ' reversing, indexes 0 to 499 are the newest. With 503 files, indexes 500 to 502, the
            ' three oldest, are deleted.
            Dim listFiles As String() = Directory.GetFiles(IO.Path.Combine(SymerenFolder, TargetFolder))
            If listFiles.Length > BACKUP_FILE_MAX_COUNT Then
                Array.Sort(listFiles)
                Array.Reverse(listFiles)

                For i As Integer = BACKUP_FILE_MAX_COUNT To listFiles.Length - 1
                    File.Delete(IO.Path.Combine(TargetFolder, listFiles(i)))
                Next
            End If

        End Sub

#End Region
#Region "DB壊れた時の全商品出力"
        ''' <summary>
        ''' Wraps MDB_Check so its exception becomes a logged False; a True from MDB_Check,
        ''' including the network-path case, gives True.
        ''' </summary>
        Public Shared Function Mdb_BreakHantei() As Boolean
            Try
                If Not (MDB_Check()) Then
                    ErrorLog("データベースが破損しています。", False)
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                ErrorLog(ex.ToString(), False)
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Compacts the application folder's SymerenDataBase.mdb into BreakTemp, then exports every
        ''' goods row from that compacted copy; it returns True only when both stages succeed.
        ''' </summary>
        Public Shared Function MDB_ZendataOutput() As Boolean
            Dim ImportFolder As String = My.Application.Info.DirectoryPath.ToString & "\BreakTemp"
            Dim mdbfilename As String
            'DB最適化
            Try

                '最適化用ＤＢ
                mdbfilename = "\SymerenDataBase.mdb"
                ErrorLog("壊れた時の全商品出力用に、" & vbCrLf & ImportFolder & mdbfilename & vbCrLf & "へ最適化開始", False)


                If Not (System.IO.Directory.Exists(ImportFolder)) Then
                    System.IO.Directory.CreateDirectory(ImportFolder)
                End If

                ' The old compacted file is deleted first because the Jet compaction writes a new
                ' file and fails if the destination already exists.
                If My.Computer.FileSystem.FileExists(ImportFolder & mdbfilename) Then
                    My.Computer.FileSystem.DeleteFile(ImportFolder & mdbfilename, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                End If

                'Access専用の方法----------------------------------------------------ここから
                'Accessエンジンをつかってのコンパクト

                Dim jetEngine As JRO.JetEngine
                '参照設定でMicrosoft Jet and Replication Objects2.6Librari(JRO20.dll)を設定
                jetEngine = New JRO.JetEngine()
                ' The source database is compacted into a new file at the BreakTemp path, giving a
                ' fresh copy to read from instead of the original file.
                jetEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & My.Application.Info.DirectoryPath.ToString & mdbfilename, "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & ImportFolder & mdbfilename)
            Catch ex As Exception
                ErrorLog(ex.ToString(), False)
                Return False
            End Try

            ' Reached only when compaction did not throw; any failure in the first stage has
            ' already returned False.
            ErrorLog("壊れた時の全商品出力用最適化ＯＫ", False)

            Try

                '注：壊れた時の全商品出力はネットワークDBでないので、何もしない

                ErrorLog("壊れた時の全商品出力開始", False)
                ' An OleDbConnection rejects a ConnectionString change while it is open, so an
                ' earlier open break connection is closed first.
                If dbBreakConnection.State = ConnectionState.Open Then
                    dbBreakConnection.Close()
                End If
                dbBreakConnection.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0; Data Source=" & ImportFolder & mdbfilename
                ' MDB_Break_AllDataOutput also returns False when the goods table is empty, so an
                ' empty table is logged here as a failure.
                If Not (MDB_Break_AllDataOutput()) Then
                    ErrorLog("壊れた時の全商品出力失敗", False)
                    Return False
                End If

            Catch ex As Exception
                ErrorLog(ex.ToString(), False)
                Return False
            End Try
            ErrorLog("壊れた時の全商品出力成功", False)
            Return True

        End Function
#End Region

        ''' <summary>
        ''' Fills a DataSet from dbBreakConnection under objLock, retrying transient errors; it
        ''' returns Nothing when the query finds no rows or the database path cannot be reached.
        ''' </summary>
        Public Shared Function MDB_Break_ReadDB(ByVal SQL As String, ByVal Table As String) As DataSet
            Dim i As Integer

            SyncLock objLock
                ' Local command that hides the shared myCmd field; only the break adapter's
                ' SelectCommand is replaced.
                Dim myCmd As New OleDbCommand(SQL, dbBreakConnection)
                dbBreakAdapter.SelectCommand = myCmd
                Dim mydataset As New DataSet()

                Do
                    Try
                        ' Fill returns the number of rows added, so an empty result becomes
                        ' Nothing rather than a DataSet with an empty table.
                        If dbBreakAdapter.Fill(mydataset, Table) = 0 Then
                            mydataset = Nothing
                        End If
                        Exit Do
                    Catch ex As Exception
                        ' These patterns match the Jet error texts for an unreachable path or
                        ' missing file, which are reported to the user at once instead of retried.
                        If (ex.Message Like "*パス名に間違いがないこと*") Or (ex.Message Like "*が見つかりませんでした*") Then
                            MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                            Return Nothing
                        Else
                            ' Other errors are retried every 100 ms while DoEvents keeps the UI
                            ' responsive; the counter passes 100 on the 101st failure, about ten
                            ' seconds in, and then the error is rethrown wrapped.
                            i += 1
                            System.Threading.Thread.Sleep(100)
                            Application.DoEvents()
                            If i > 100 Then
                                Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                            End If
                        End If
                    End Try
                Loop

                Return mydataset
            End SyncLock

        End Function
        ''' <summary>
        ''' Writes all goods rows as tab-separated Shift-JIS text (code page 932) to an .xls-named
        ''' file on the desktop; it returns True only after rows were written.
        ''' </summary>
        Public Shared Function MDB_Break_AllDataOutput() As Boolean
            Dim sw As System.IO.StreamWriter = Nothing


            Try

                Dim sfilename As String = System.Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) & "\最新全商品データ.xls"

                Dim ReadData As System.Data.DataSet = MDB_Break_ReadDB("Select goods.* FROM goods", "goods")

                ' The file is created before the row check, so an empty goods table still leaves a
                ' new, empty file in place of any earlier one.
                sw = New System.IO.StreamWriter(sfilename, False, System.Text.Encoding.GetEncoding(932))

                ' A Nothing result covers both zero rows and an unreachable database, and both
                ' lead to the log entry and False below.
                If ReadData IsNot Nothing Then
                    ' The header holds 28 columns, and each data row below writes the same 28
                    ' fields in the same order, the last without a trailing tab.
                    sw.Write("商品ID" & vbTab)
                    sw.Write("タイトル" & vbTab)
                    sw.Write("ＳＫＵ" & vbTab)
                    sw.Write("出品日" & vbTab)
                    sw.Write("仕入価格" & vbTab)
                    sw.Write("現在価格" & vbTab)
                    sw.Write("出品価格" & vbTab)
                    sw.Write("出品時ランキング" & vbTab)
                    sw.Write("現在ランキング" & vbTab)
                    sw.Write("コンディション" & vbTab)
                    sw.Write("コメント" & vbTab)
                    sw.Write("プロダクトID(ASIN)" & vbTab)
                    sw.Write("海外発送" & vbTab)
                    sw.Write("プロダクトIDタイプ" & vbTab)
                    sw.Write("価格最適化" & vbTab)
                    sw.Write("数量" & vbTab)
                    sw.Write("下限価格" & vbTab)
                    sw.Write("上限価格" & vbTab)
                    sw.Write("FBA" & vbTab)
                    sw.Write("FNSKU" & vbTab)

                    sw.Write("販売日" & vbTab)
                    sw.Write("注文ID" & vbTab)
                    sw.Write("顧客ID" & vbTab)
                    sw.Write("販売価格" & vbTab)
                    sw.Write("販売数" & vbTab)

                    sw.Write("送料" & vbTab)

                    sw.Write("カテゴリー" & vbTab)
                    sw.Write("前回オンリー１か")
                    sw.WriteLine()

                    ' Each row is wrapped in Goods; the Yobi lookups supply the columns that are
                    ' not direct properties, such as FNSKU, order id, shipping price and category.
                    For Each goodsRow As DataRow In ReadData.Tables(0).Rows
                        Dim goodsData = New Goods(goodsRow)
                        Dim comment As String
                        ' Tabs and line breaks are removed from the comment so it cannot split its
                        ' row or shift later columns; the title has only line feeds removed.
                        comment = goodsData.Comment.Replace(vbTab, "")
                        comment = comment.Replace(vbCrLf, "")
                        comment = comment.Replace(vbLf, "")
                        comment = comment.Replace(Chr(13), "")

                        sw.Write(goodsData.GoodsID & vbTab)
                        sw.Write(Replace(goodsData.Title, vbLf, "") & vbTab)
                        sw.Write(goodsData.SKU & vbTab)

                        sw.Write(goodsData.ExhibitDate & vbTab)
                        sw.Write(goodsData.PurchasePrice & vbTab)
                        sw.Write(goodsData.CurrentPrice & vbTab)
                        sw.Write(goodsData.ExhibitPrice & vbTab)
                        sw.Write(goodsData.ExhibitRanking & vbTab)
                        sw.Write(goodsData.CurrentRanking & vbTab)

                        sw.Write(goodsData.Condition & vbTab)
                        sw.Write(comment & vbTab)
                        sw.Write(goodsData.ProductId & vbTab)

                        sw.Write(goodsData.OverSeaShip & vbTab)
                        sw.Write(goodsData.ProductIdType & vbTab)
                        ' NotPriceChange is inverted for display: True prints しない and False prints
                        ' する.
                        sw.Write(IIf(goodsData.NotPriceChange, "しない", "する") & vbTab)
                        sw.Write(goodsData.Quantity & vbTab)
                        sw.Write(goodsData.LowPrice & vbTab)
                        sw.Write(goodsData.HighPrice & vbTab)
                        sw.Write(goodsData.Media & vbTab)

                        sw.Write(goodsData.getYobi("FNSKU") & vbTab)

                        ' An unset date compares equal to Nothing and prints as an empty cell
                        ' instead of the default date.
                        sw.Write(IIf(goodsData.PurchaseDay = Nothing, "", goodsData.PurchaseDay.ToShortDateString) & vbTab)

                        sw.Write(goodsData.getYobi("OrderGoodsID") & vbTab)

                        sw.Write(goodsData.CustomerID & vbTab)
                        sw.Write(goodsData.SalesPrice & vbTab)
                        sw.Write(goodsData.SalesCount & vbTab)

                        sw.Write(goodsData.getYobi("ShippingPrice") & vbTab)

                        sw.Write(goodsData.getYobi("Category") & vbTab)
                        ' Only the exact text "True" prints はい; anything else, including an empty
                        ' value, prints いいえ.
                        sw.Write(IIf(goodsData.getYobi("isOnlyOne") = "True", "はい", "いいえ"))

                        sw.WriteLine()
                    Next

                    ' Closed here so the file is complete before returning True; the Finally block
                    ' closes it again, which does no harm to a StreamWriter.
                    sw.Close()
                    ReadData.Dispose()
                    ReadData = Nothing
                    Return True
                Else
                    ErrorLog("出力する商品が存在していないので、出力していません。", False)
                End If

            Catch ex As Exception
                ErrorLog(ex.ToString(), False)
            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                End If
            End Try
            Return False
        End Function
#Region "MDB_Check"
        ''' <summary>
        ''' Reads the whole goods table to make Jet touch every row; success returns True, and any
        ''' other error is rethrown as an ApplicationException saying the database may be damaged.
        ''' </summary>
        Public Shared Function MDB_Check() As Boolean
            SyncLock objLock
                Dim SQL As String = "Select * FROM goods"
                Dim Table As String = "goods"
                Dim myCmd As New OleDbCommand(SQL, myConnection)
                myAdapter.SelectCommand = myCmd
                Dim mydataSet As New DataSet()

                Try
                    myAdapter.Fill(mydataSet, Table)
                    mydataSet = Nothing
                    Return True
                Catch ex As Exception
                    ' A path or network error shows a dialog and returns True, so to callers such
                    ' as Mdb_BreakHantei only the other errors count as damage.
                    If (ex.Message Like "*パス名に間違いがないこと*") Or (ex.Message Like "*が見つかりませんでした*") Then
                        MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                        Return True
                    Else
                        Throw New ApplicationException("データベースのチェックでエラーが発生しました。" & vbCrLf & "データベースが壊れている可能性があります。" & vbCrLf & ex.Message)
                    End If


                End Try

            End SyncLock
        End Function


        '100件チェック用
        Public Shared Function MDB_Check100() As Boolean
            SyncLock objLock
                Dim SQL As String
                Dim Table As String

                Randomize()
                SQL = "Select Top 100 * FROM goods"
                Table = "goods"


                ' Replaces the shared adapter's SelectCommand, which is why this runs inside the
                ' objLock block.
                Dim myCmd As New OleDbCommand(SQL, myConnection)
                myAdapter.SelectCommand = myCmd
                Dim mydataSet As New DataSet()

                Try
                    myAdapter.Fill(mydataSet, Table)
                    mydataSet = Nothing
                    Return True
                Catch ex As Exception
                    If (ex.Message Like "*パス名に間違いがないこと*") Or (ex.Message Like "*が見つかりませんでした*") Then
                        MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                        Return True
                    Else
                        Return False
                    End If
                End Try
            End SyncLock
        End Function

#End Region


    End Class

End Namespace
