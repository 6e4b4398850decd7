' Runs every read and write against the Access database through the shared myConnection, myCmd and
' myAdapter, and each method holds objLock while it uses them so that threads cannot interleave
' statements. SQL is built by string concatenation, with single quotes doubled in text values.
' Failures are sorted by matching the exception message against fixed Japanese texts. A missing
' path usually shows a message box and returns, while syntax and duplicate-key errors usually
' throw ApplicationException. Any other error sleeps MaxFree100 and jumps back to a retry label
' until a per-call counter passes its limit. Reads leave the connection to Fill, while writes open
' and close it explicitly around ExecuteScalar.
Imports System.Data.OleDb
Imports System.Runtime.Serialization.Formatters.Binary
Imports Newtonsoft.Json
Imports System.Threading
Imports VBReport.Document
Imports VBReport
Imports VBReport.Shared
Imports Symeren.Constants
Imports System.IO.Compression
Imports System.Drawing
Imports System.Net.Http

Namespace Symeren
Partial Public Class UtilSymeren

#Region " FBA/FBA2016 "
#End Region

#Region " ＤＢファイルアクセス関連 "

    '--------------------------------------------------
    '　マルチスレッド対応
    '--------------------------------------------------

    '--------------------------------------------------
    '　商品価格の【ＤＢ】書き込み
    '--------------------------------------------------
    Public Shared Sub WriteDBAll(ByVal DBGoods As List(Of Goods))
        ' Counts failed attempts. It is a local, so it starts at zero on each call and keeps its
        ' value across the GoTo jumps back to BusyError.
        Dim errcount As Integer

        Dim myQuery As String = ""

' This retry label sits outside SyncLock, so an exception releases objLock and a retry takes it
' again and reopens the connection. The whole list is replayed from its first item, so rows
' updated before the failure are updated again with the same values.
BusyError:
        Try
            ' The connection is opened once for the whole list, not per row, and the lock keeps
            ' other threads off myConnection and myCmd until the last UPDATE is done.
            SyncLock objLock
                myConnection.Open()
                myCmd.Connection = myConnection
                ' 更新などのSQL文
                For Each item In DBGoods
                    ' Builds one UPDATE per item, keyed by GoodsId. Numeric fields are
                    ' concatenated unquoted. Yobi has its single quotes doubled, so O'Neil is
                    ' written as 'O''Neil'. PriceUpDate is wrapped in quotes as text.
                    myQuery = "UPDATE goods SET "
                    myQuery += " [CurrentPrice] = " & item.CurrentPrice
                    myQuery += ",[NotPriceChange] = " & item.NotPriceChange
                    myQuery += ",[HighPrice] = " & item.HighPrice
                    myQuery += ",[LowPrice] = " & item.LowPrice
                    myQuery += ",[Yobi] = '" & Replace(item.Yobi, "'", "''") & "'"
                    myQuery += ",[CurrentRanking] = " & item.CurrentRanking
                    myQuery += ",[PriceUpDate] = '" & item.PriceUpDate & "'"
                    myQuery += " WHERE [GoodsId] = " & item.GoodsID
                    myCmd.CommandText = myQuery
                    ' ExecuteScalar runs the UPDATE, and its return value is ignored.
                    myCmd.ExecuteScalar()
                    item = Nothing
                Next
                myConnection.Close()
        End SyncLock
        Catch ex As System.Exception
            ' The connection is closed first so that a retry, or the next caller, can Open it
            ' again without an already-open error.
            myConnection.Close()
            '何からのエラーのためアクセスできなかった場合（排他制御中、排他制御エラー）
            If ex.Message Like "*パス名に間違いがないこと*" _
            Or ex.Message Like "*が見つかりませんでした*" Then

                ' A missing-path or not-found message is treated as a lost link to the database
                ' PC. The user is told, and the sub returns without an exception, so rows after
                ' the failing one are not written.
                MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                Exit Sub
                ' ** クエリ文法上のエラーの場合
            ElseIf ex.Message Like "*クエリ式*" Then
                ' Syntax and duplicate-key errors are not retried, because repeating the same SQL
                ' would fail the same way.
                Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                '  ** 一意インデックス制約違反エラーの場合
            ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                Throw New ApplicationException("データベース重複登録エラー！ " & vbCrLf & ex.Message)
            Else
                ' Any other error waits MaxFree100, lets the UI process pending messages, and
                ' retries. The fourth failure makes errcount 4, which is greater than 3, so at
                ' most three retries run before the ApplicationException.
                Thread.Sleep(MaxFree100)
                myConnection.Close()
                Application.DoEvents()
                errcount += 1
                If errcount > 3 Then
                    Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                End If
                GoTo BusyError
            End If
        End Try
    End Sub

    '--------------------------------------------------
    '　ＤＢ読み込み関数
    '--------------------------------------------------
    Public Shared Function ReadDB(ByVal SQL As String, ByVal Table As String) As DataSet
        Dim myCommand As OleDbCommand
        Dim mydataset As DataSet

        Dim errcount As Integer

        '------------------------------------------------
        '　マルチスレッド対応
        '------------------------------------------------
        SyncLock objLock
            ' A new command is built per call but attached to the shared myAdapter, so
            ' SelectCommand must be set and used inside the lock before another thread replaces
            ' it.
            myCommand = New System.Data.OleDb.OleDbCommand(SQL, myConnection)
            myAdapter.SelectCommand = myCommand

            mydataset = New DataSet()
' This label is inside SyncLock, so retries keep objLock and other threads wait for the whole
' retry sequence.
BusyError:
            Try
                ' Fill opens the shared connection if it is closed and closes it afterwards. It
                ' returns the number of rows added to the table named by Table.
                Dim fillCnt As Integer = myAdapter.Fill(mydataset, Table)

                ' Zero rows gives Nothing, not an empty DataSet. Callers must therefore check for
                ' Nothing, which covers both the no-match case and the network case below.
                If fillCnt = 0 Then
                    mydataset = Nothing
                End If

            Catch ex As System.Exception
                If ex.Message Like "*パス名に間違いがないこと*" _
                    Or ex.Message Like "*が見つかりませんでした*" Then
                    MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                    Return Nothing
                Else
                    ' Any non-empty message satisfies this condition, so only an exception with an
                    ' empty message reaches the Else branch. Each failure is logged with the SQL
                    ' through PCInfo. The eleventh failure makes errcount 11, which is greater
                    ' than 10, and throws.
                    If ex.Message Like "*メモリ*" OrElse ex.Message <> "" Then
                        PCInfo(ex.Message & vbCrLf & SQL)
                        errcount += 1
                        Thread.Sleep(MaxFree100)
                        If errcount > 10 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                        GoTo BusyError
                    Else
                        '何からのエラーのためアクセスできなかった場合　（排他制御中、排他制御エラー）
                        errcount += 1
                        Thread.Sleep(MaxFree100)
                        Application.DoEvents()
                        If errcount > 10 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                        GoTo BusyError
                    End If
                End If
            End Try

            ' Returning from inside SyncLock releases objLock.
            Return mydataset

        End SyncLock

    End Function

    '--------------------------------------------------
    '　ＤＢ読み書き関数
    '--------------------------------------------------
    Public Shared Sub ReadWriteParameters(ByVal ReadSQL As String, ByVal WriteSQL As String, ByVal Key As String)
        ' If ReadSQL returns no rows, a Parameters row with this Key and empty Value, A, B and C
        ' is inserted before WriteSQL runs, so WriteSQL finds a row in place.
        Dim myCommand As OleDbCommand
        Dim mydataset As DataSet

        ' One counter serves both the read phase and the write phase, so retries spent reading
        ' reduce the retries left for writing.
        Dim errcount As Integer

        '------------------------------------------------
        '　マルチスレッド対応
        '------------------------------------------------
        SyncLock objLock
            myCommand = New OleDbCommand(ReadSQL, myConnection)
            myAdapter.SelectCommand = myCommand

            mydataset = New DataSet()
BusyError:
            Try
                ' The DataSet is used only for its row count, and the loaded values are discarded.
                Dim fillCnt As Integer = myAdapter.Fill(mydataset, "[Parameters]")

                ' WriteDB is called while this thread holds objLock. SyncLock uses Monitor, which
                ' lets the same thread enter the lock again.
                If fillCnt = 0 Then
                    ' 0件の場合、データ項目を追加しておく
                    WriteDB("INSERT INTO [Parameters] ([Key], [Value], [A], [B], [C]) Values ('" & Replace(Key, "'", "''") & "', '', '', '', '')")
                End If

            Catch ex As System.Exception
                If ex.Message Like "*パス名に間違いがないこと*" _
                    Or ex.Message Like "*が見つかりませんでした*" Then
                    ' Unlike ReadDB, a missing database here throws instead of showing a message,
                    ' so WriteSQL does not run.
                    Throw New ApplicationException("データベースが見つかりませんでした。" & vbCrLf & ex.Message)
                Else
                    If ex.Message Like "*メモリ*" OrElse ex.Message <> "" Then
                        PCInfo(ex.Message & vbCrLf & ReadSQL)
                        errcount += 1
                        Thread.Sleep(MaxFree100)
                        ' MaxFree100 is both the sleep length in milliseconds and the failure
                        ' limit, so changing it changes both how long each wait lasts and how many
                        ' attempts are allowed.
                        If errcount > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                        GoTo BusyError
                    Else
                        '何からのエラーのためアクセスできなかった場合　（排他制御中、排他制御エラー）
                        errcount += 1
                        Thread.Sleep(MaxFree100)
                        Application.DoEvents()
                        If errcount > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                        GoTo BusyError
                    End If
                End If
            End Try

            '------------------------------------------------
            ' 書き込みのループ
            '------------------------------------------------
BusyError2:
            ' The write phase opens the connection itself, because ExecuteScalar, unlike Fill,
            ' needs an already-open connection.
            Try
                myConnection.Open()
                myCmd.CommandText = WriteSQL
                'BOF
                myCmd.Connection = myConnection
                myCmd.ExecuteScalar()
                'EOF
                myConnection.Close()

            Catch ex As System.Exception
                myConnection.Close()
                If ex.Message Like "*パス名に間違いがないこと*" _
                    Or ex.Message Like "*が見つかりませんでした*" Then
                    ' In the write phase, a network failure only shows a message and returns. Any
                    ' row inserted above remains without WriteSQL applied.
                    MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                    Exit Sub
                    ' ** クエリ文法上のエラーの場合
                ElseIf ex.Message Like "*クエリ式*" Then
                    Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    '  ** 一意インデックス制約違反エラーの場合
                ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                    Throw New ApplicationException("データベース重複登録エラー！ " & vbCrLf & ex.Message)
                Else

                    Thread.Sleep(MaxFree100)
                    myConnection.Close()
                    Application.DoEvents()
                    errcount += 1
                    If errcount > MaxFree100 Then
                        Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                    End If
                    GoTo BusyError2
                End If
            End Try

        End SyncLock

    End Sub

#End Region

#Region " 注文データの保留登録・消去 "
    '------------------------------------------------------------
    '　予約保留データの移動（登録）
    '------------------------------------------------------------
    Public Shared Sub MoveToReserveAnOrder(ByVal OrderID As String)
        ' Moves one order from OrderByReport to ReserveAnOrder in three steps under one lock: read
        ' the row, INSERT a copy, then DELETE the original.
        Dim CheckSQL As String
        Dim myCommand As OleDbCommand
        Dim mydataset As DataSet

        ' This counter is shared by the read, insert and delete phases, and each phase compares it
        ' with MaxFree100.
        Dim errcount As Integer

        Dim myQuery As String

        '------------------------------------------------
        '　マルチスレッド対応
        '------------------------------------------------
        SyncLock objLock
            ' OrderID is compared as quoted text, with its single quotes doubled.
            CheckSQL = "SELECT * FROM OrderByReport WHERE OrderID = '" & Replace(OrderID, "'", "''") & "'"

            myCommand = New OleDbCommand(CheckSQL, myConnection)
            myAdapter.SelectCommand = myCommand

            mydataset = New DataSet()
BusyError:
            Try
                ' The count that Fill returns is ignored here, and emptiness is checked after the
                ' Try.
                myAdapter.Fill(mydataset, "[OrderByReport]")

            Catch ex As System.Exception
                If ex.Message Like "*パス名に間違いがないこと*" _
                    Or ex.Message Like "*が見つかりませんでした*" Then
                    ' A missing database throws at the read step, so nothing is inserted or
                    ' deleted.
                    Throw New ApplicationException("データベースが見つかりませんでした。" & vbCrLf & ex.Message)
                Else
                    If ex.Message Like "*メモリ*" OrElse ex.Message <> "" Then
                        PCInfo(ex.Message & vbCrLf & CheckSQL)
                        errcount += 1
                        Thread.Sleep(MaxFree100)
                        If errcount > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        Else
                            GoTo BusyError
                        End If
                    Else
                        '何からのエラーのためアクセスできなかった場合　（排他制御中、排他制御エラー）
                        errcount += 1
                        Thread.Sleep(MaxFree100)
                        Application.DoEvents()
                        If errcount > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        Else
                            GoTo BusyError
                        End If
                    End If
                End If
            End Try

            ' The DataSet is never Nothing here. If no order matched, nothing is moved.
            If mydataset.Tables.Count = 0 OrElse mydataset.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If
            If mydataset IsNot Nothing Then
                '         Orderbyreport
                'F1        0                       OrderID
                'F2        1                       Status
                'F3        2                       OrderReceptDate
                'F4        3                       CustomerName
                'F5        4                       ReceiverName
                'F6        5                       EMail
                'F7        6                       Address1
                'F8        7                       Address2
                'F9        8                       Address3
                'F10       9                       City
                'F11       10                      Pref
                'F12       11                      Post
                'F13       12                      Country
                'F14       13                      Comment
                'F15       14                      UPC
                'F16       15                      FBA会社情報
                'F17       16                      OrderGoodsList
                'F18       17                      CustomerID
                'F19       18                      isDeliverysheetPrinｔ
                'F20       19                      isShippingLavelPrint
                'F21       20                      isOrderMailSend
                'F22       21                      isShippingMailSend
                'F23       22                      OrderMail
                'F24       23                      ShippingMail
                'F25       24                      OrderMailTitle
                'F26       25                      ShippingMailTitle
                'F27       26                      ShippmentNo
                'F28       27                      ShippmentCompany

                'INSERT文が長い(_́◡`_)
                myQuery = "INSERT INTO ReserveAnOrder (OrderID, Status, OrderReceptDate, CustomerName, ReceiverName, EMail" &
                  ",Address1,Address2,Address3,City,Pref,Post,Country" &
                  ",Comment,UPC,OrderGoodsList,CustomerID,isDeliverysheetPrinｔ,isShippingLavelPrint,isOrderMailSend" &
                  ",isShippingMailSend,OrderMail,ShippingMail,OrderMailTitle,ShippingMailTitle,ShippmentNo,ShippmentCompany" &
                  ") VALUES ('" &
                   mydataset.Tables(0).Rows(0)(0).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(1).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(2).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(3).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(4).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(5).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(6).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(7).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(8).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(9).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(10).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(11).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(12).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(13).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(FBA).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(15).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(16).ToString.Replace("'", "''") & "'"

                ' Values are matched to the column list by position only. Indices 0–13, the index
                ' held in FBA, 15 and 16 give 17 text values; four flags and six more text values
                ' follow, 27 in all. Reordering either list alone shifts data into the wrong
                ' columns. Index 16 is the only text value copied without Trim. Each flag is
                ' compared with "True" and written as '-1' or '0', the values Access uses for True
                ' and False; a True at index 17 appends ,'-1'.
                If mydataset.Tables(0).Rows(0)(17) = "True" Then
                    myQuery = myQuery & ",'-1'"
                Else
                    myQuery = myQuery & ",'0'"
                End If
                ' The isShippingLavelPrint value is read from the column index held in FBA2016,
                ' not from a literal index.
                If mydataset.Tables(0).Rows(0)(FBA2016) = "True" Then
                    myQuery = myQuery & ",'-1'"
                Else
                    myQuery = myQuery & ",'0'"
                End If
                If mydataset.Tables(0).Rows(0)(19) = "True" Then
                    myQuery = myQuery & ",'-1'"
                Else
                    myQuery = myQuery & ",'0'"
                End If
                If mydataset.Tables(0).Rows(0)(20) = "True" Then
                    myQuery = myQuery & ",'-1'"
                Else
                    myQuery = myQuery & ",'0'"
                End If

                ' Indices 21 to 26 fill the six text columns from OrderMail to ShippmentCompany,
                ' and the closing parenthesis completes the VALUES list.
                myQuery = myQuery & ",'" &
                   mydataset.Tables(0).Rows(0)(21).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(22).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(23).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(24).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(25).ToString.Trim.Replace("'", "''") & "','" &
                   mydataset.Tables(0).Rows(0)(26).ToString.Trim.Replace("'", "''") & "'" &
                   ")"
            End If

            '------------------------------------------------
            ' 書き込みのループ
            '------------------------------------------------
BusyError2:
            ' The INSERT runs before the DELETE, so a failure between the two leaves the order in
            ' both tables rather than in neither.
            Try
                myConnection.Open()
                myCmd.CommandText = myQuery
                'BOF
                myCmd.Connection = myConnection
                myCmd.ExecuteScalar()
                'EOF
                myConnection.Close()

            Catch ex As System.Exception
                myConnection.Close()
                If ex.Message Like "*パス名に間違いがないこと*" _
                    Or ex.Message Like "*が見つかりませんでした*" Then
                    ' A network failure at the insert step returns before the DELETE, so the order
                    ' stays in OrderByReport.
                    MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                    Exit Sub
                    ' ** クエリ文法上のエラーの場合
                ElseIf ex.Message Like "*クエリ式*" Then
                    Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    '  ** 一意インデックス制約違反エラーの場合
                ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                    ' A duplicate key means the order is already in ReserveAnOrder. The user is
                    ' told, and the sub returns before the DELETE, so both copies remain for the
                    ' user to resolve.
                    MsgBox("この注文データは既に保留に入っています。" & vbCrLf & "どちらかを削除してください。", MsgBoxStyle.Critical, "確認メッセージ")
                    Exit Sub
                Else
                    Thread.Sleep(MaxFree100)
                    myConnection.Close()
                    Application.DoEvents()
                    errcount += 1
                    If errcount > MaxFree100 Then
                        Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                    Else
                        GoTo BusyError2
                    End If
                End If
            End Try

            '------------------------------------------------
            ' =====今取り出した行を削除する=====
            '------------------------------------------------
            'BOF
            myQuery = "DELETE FROM OrderByReport WHERE OrderID = '" & Replace(OrderID, "'", "''") & "'"

            '------------------------------------------------
            ' 書き込みのループ

            '------------------------------------------------
BusyError3:
            ' This step is reached only after the INSERT succeeded. It removes the source row
            ' using the same escaped OrderID.
            Try
                myConnection.Open()
                myCmd.CommandText = myQuery
                'BOF
                myCmd.Connection = myConnection
                myCmd.ExecuteScalar()
                'EOF
                myConnection.Close()

            Catch ex As System.Exception
                myConnection.Close()
                If ex.Message Like "*パス名に間違いがないこと*" _
                    Or ex.Message Like "*が見つかりませんでした*" Then
                    ' If the delete step loses the network, the copy already exists in
                    ' ReserveAnOrder and the original also remains in OrderByReport.
                    MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "確認メッセージ")
                    Exit Sub
                    ' ** クエリ文法上のエラーの場合
                ElseIf ex.Message Like "*クエリ式*" Then
                    Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    '  ** 一意インデックス制約違反エラーの場合
                ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                    Throw New ApplicationException("データベース重複登録エラー！ " & vbCrLf & ex.Message)
                Else
                    ' Retries jump to BusyError3, so only the DELETE is repeated and not the
                    ' INSERT that has already succeeded.
                    Thread.Sleep(MaxFree100)
                    myConnection.Close()
                    Application.DoEvents()
                    errcount += 1
                    If errcount > MaxFree100 Then
                        Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                    Else
                        GoTo BusyError3
                    End If
                End If
            End Try

        End SyncLock

    End Sub

#End Region

End Class
End Namespace
