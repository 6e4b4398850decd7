Imports System.Windows.Forms.DialogResult
Imports Symeren.CoreComponent.CoreFunction
Imports VBReport.Viewer
Imports VBReport.Document

Imports System.Math
Imports System.Threading
Imports System.Web.HttpUtility
Imports ICSharpCode.SharpZipLib.Zip

Imports IWshRuntimeLibrary
Imports System.Data.OleDb
Imports System.Management
Imports Newtonsoft.Json
Imports System.Web
Imports System.Net.Http
Imports Symeren.CoreComponent

Namespace Symeren

Partial Public Class UtilSymeren

    ' 取置きの注文をOrderByReportへコピー
    Public Shared Sub ReserveAnOrderToOrderByReport(ByVal OrderID As String)

        ' Moves one reserved order: reads its ReserveAnOrder row, inserts a copy into
        ' OrderByReport, then deletes the reserved row. The whole sequence runs under objLock, so
        ' the shared myConnection, myAdapter and myCmd are used by one caller at a time, and other
        ' callers of the locked methods here wait until it finishes.
        SyncLock objLock
            Dim sqlstr As String
            Dim sqlGetVal As String
            Dim dsGet As DataSet
            Dim myCommand As System.Data.OleDb.OleDbCommand
            '***** ReserveAnOrderからデータ読込み *****
            sqlstr = "SELECT * FROM ReserveAnOrder " _
                   & "WHERE OrderID = '" & Replace(OrderID, "'", "''") & "'"

            ' Set the SelectCommand of the data adapter.
            myCommand = New System.Data.OleDb.OleDbCommand( _
                        sqlstr, myConnection)
            ' The shared adapter's SelectCommand is replaced on every call, so it is only
            ' meaningful while objLock is held. Single quotes in OrderID are doubled before it
            ' goes into the literal, e.g. O'Neil becomes O''Neil.
            myAdapter.SelectCommand = myCommand

            '	セット先データセットを作成
            dsGet = New DataSet

            ' One retry counter serves all three loops in this method and is never reset. Failures
            ' during the read therefore use up part of the budget for the insert and delete loops
            ' that follow.
            Dim lngCnt As Integer
            ' Fill opens and closes myConnection itself when it is closed, so this read loop needs
            ' no explicit Open.
            While True
                Try
                    ' ReserveAnOrderテーブルの全レコードを取得
                    myAdapter.Fill(dsGet, "[ReserveAnOrder]")
                    Exit While
                Catch ex As Exception
                    ' A missing database file or path is treated as permanent and rethrown at
                    ' once, without a retry. The match relies on the wording of the Japanese
                    ' provider messages. Other wording falls through to the retry branches.
                    If ex.Message Like "*パス名に間違いがないこと*" _
                        Or ex.Message Like "*が見つかりませんでした*" Then
                        Throw New ApplicationException("データベースが見つかりませんでした。" & vbCrLf & ex.Message)
                    ElseIf ex.Message Like "*メモリ*" _
                        OrElse ex.Message <> "" Then
                        ' Any non-empty message lands in this branch, since the non-empty test
                        ' already covers the memory test. The Else below therefore runs only for
                        ' an exception with an empty message. Each failure hands the message and
                        ' SQL to PCInfo before waiting.
                        PCInfo(ex.Message & vbCrLf & sqlstr)
                        lngCnt += 1
                        Thread.Sleep(MaxFree100)
                        ' MaxFree100 is used both as the sleep in milliseconds and as the failure
                        ' limit. The loop throws on the failure that pushes lngCnt past it.
                        If lngCnt > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    Else
                        ' This branch also pumps the message queue with DoEvents during the wait.
                        ' Its limit check is the same as in the branch above.
                        lngCnt += 1
                        Thread.Sleep(MaxFree100)
                        Application.DoEvents()
                        If lngCnt > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    End If
                End Try
            End While

            ' An order ID with no reserved row ends the method here, so nothing is inserted or
            ' deleted.
            If dsGet.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If

            If dsGet Is Nothing = False Then

                ' Only the first matching row is copied, and values are taken by column position 0
                ' to 26 rather than by name. The field order of ReserveAnOrder must match this
                ' column list, because adding or moving a column in either table shifts every
                ' value after it.
                sqlGetVal = "INSERT INTO OrderByReport (OrderID, Status, OrderReceptDate, CustomerName, ReceiverName, EMail"
                sqlGetVal = sqlGetVal & ",Address1,Address2,Address3,City,Pref,Post,Country"
                sqlGetVal = sqlGetVal & ",Comment,UPC,OrderGoodsList,CustomerID,isDeliverysheetPrinｔ,isShippingLavelPrint,isOrderMailSend"
                sqlGetVal = sqlGetVal & ",isShippingMailSend,OrderMail,ShippingMail,OrderMailTitle,ShippingMailTitle,ShippmentNo,ShippmentCompany"
                ' Each text value is converted with ToString, trimmed, has its quotes doubled and
                ' is wrapped in single quotes. A DBNull becomes an empty string.
                sqlGetVal = sqlGetVal & ") VALUES ('" & dsGet.Tables(0).Rows(0).Item(0).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(1).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(2).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(3).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(4).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(5).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(6).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(7).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(8).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(9).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(10).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(11).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(12).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(13).ToString.Trim.Replace("'", "''") & "'"
                ' The value at index FBA is the one that fills the UPC column in the list above.
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(FBA).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(15).ToString.Trim.Replace("'", "''") & "'"
                ' This value fills CustomerID and is the only text field that is not trimmed, so
                ' its leading and trailing spaces are kept.
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(16).ToString.Replace("'", "''") & "'"
                ' The four flag columns are written as Access-style booleans. A value equal to
                ' "True" becomes -1 and anything else becomes 0, e.g. a stored True gives '-1' and
                ' False gives '0'. Index FBA2016 supplies isShippingLavelPrint.
                If dsGet.Tables(0).Rows(0).Item(17) = "True" Then
                    sqlGetVal = sqlGetVal & ",'-1'"
                Else
                    sqlGetVal = sqlGetVal & ",'0'"
                End If
                If dsGet.Tables(0).Rows(0).Item(FBA2016) = "True" Then
                    sqlGetVal = sqlGetVal & ",'-1'"
                Else
                    sqlGetVal = sqlGetVal & ",'0'"
                End If
                If dsGet.Tables(0).Rows(0).Item(19) = "True" Then
                    sqlGetVal = sqlGetVal & ",'-1'"
                Else
                    sqlGetVal = sqlGetVal & ",'0'"
                End If
                If dsGet.Tables(0).Rows(0).Item(20) = "True" Then
                    sqlGetVal = sqlGetVal & ",'-1'"
                Else
                    sqlGetVal = sqlGetVal & ",'0'"
                End If
                ' Items 21 to 26 fill the two mail bodies, the two mail titles, the shipment
                ' number and the shipment company, in that order.
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(21).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(22).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(23).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(24).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(25).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ",'" & dsGet.Tables(0).Rows(0).Item(26).ToString.Trim.Replace("'", "''") & "'"
                sqlGetVal = sqlGetVal & ")"
            End If

            ' Unlike Fill, the command needs the connection opened explicitly. It is closed again
            ' on success, so later Fill calls and Opens find it closed.
            While True
                Try
                    '***** データベースオープン *****
                    myConnection.Open()

                    '***** 更新コマンドイニシャライズ *****
                    myCmd.CommandText = sqlGetVal
                    myCmd.Connection = myConnection

                    '***** 更新SQL実行 *****
                    myCmd.ExecuteScalar()

                    '***** データベースクローズ *****
                    myConnection.Close()
                    Exit While

                Catch ex As Exception
                    ' Closing first means the next Open in the retry does not fail on a connection
                    ' left open by the failed command.
                    myConnection.Close()
                    ' On a missing database, the user is told to check the network link to the
                    ' database PC. The method then returns before the delete step, so the order
                    ' stays in ReserveAnOrder.
                    If ex.Message Like "*パス名に間違いがないこと*" _
                        Or ex.Message Like "*が見つかりませんでした*" Then
                        MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message _
                            , MsgBoxStyle.Exclamation, "確認メッセージ")
                        Exit Sub
                    ElseIf ex.Message Like "*クエリ式*" Then
                        ' A query expression error comes from the built SQL itself, and retrying
                        ' cannot change it, so it is rethrown.
                        Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                        ' A duplicate-key error means OrderByReport already holds this order. The
                        ' user is asked to delete the existing data, and the method stops before
                        ' the delete step, so the reserved row is kept.
                        MsgBox("同じ注文データがあります。" & vbCrLf & "注文データを削除してください。" _
                            , MsgBoxStyle.Critical, "確認メッセージ")
                        Exit Sub
                    End If

                    ' Any other error is treated as transient: wait, close, let the UI process
                    ' messages, then retry until the shared counter passes MaxFree100.
                    Thread.Sleep(MaxFree100)
                    myConnection.Close()
                    '*****************************
                    Application.DoEvents()
                    '*****************************
                    lngCnt += 1
                    If lngCnt > MaxFree100 Then
                        Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                    End If
                End Try
            End While

            '***** ReserveAnOrderから消去 *****
            sqlstr = "DELETE FROM ReserveAnOrder WHERE OrderID = '" & Replace(OrderID, "'", "''") & "'"
            ' The delete runs only after the insert has succeeded, so the reserved row is never
            ' removed without its copy. Exit Sub on success leaves both the loop and the method,
            ' and leaving the SyncLock block releases objLock.
            While True
                Try
                    '***** データベースオープン *****
                    myConnection.Open()

                    '***** 更新コマンドイニシャライズ *****
                    myCmd.CommandText = sqlstr
                    myCmd.Connection = myConnection

                    '***** 更新SQL実行 *****
                    myCmd.ExecuteScalar()

                    '***** データベースクローズ *****
                    myConnection.Close()
                    Exit Sub

                Catch ex As Exception
                    myConnection.Close()
                    If ex.Message Like "*パス名に間違いがないこと*" _
                        Or ex.Message Like "*が見つかりませんでした*" Then
                        MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message _
                            , MsgBoxStyle.Exclamation, "確認メッセージ")
                        Exit Sub
                    ElseIf ex.Message Like "*クエリ式*" Then
                        Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                        ' Here a duplicate-key error is rethrown instead of shown to the user.
                        Throw New ApplicationException("データベース重複登録エラー！ " & vbCrLf & ex.Message)
                    End If

                    Thread.Sleep(MaxFree100)
                    myConnection.Close()
                    '*****************************
                    Application.DoEvents()
                    '*****************************
                    lngCnt += 1
                    If lngCnt > MaxFree100 Then
                        Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                    End If
                End Try
            End While
        End SyncLock
    End Sub

    ''' <summary>
    ''' 顧客データ削除
    ''' </summary>
    Public Shared Sub DeleteCustomer()
        ' Finds customers with no goods rows and, after the user confirms, deletes them one at a
        ' time. All of this runs under objLock, so the shared connection objects are not used
        ' concurrently.
        SyncLock objLock
            Dim sqlstr As String
            Dim sqlDel As String
            Dim dsGet As DataSet
            Dim myCommand As System.Data.OleDb.OleDbCommand
            '***** customerから使っていない顧客コードデータ読込み *****
            sqlstr = "SELECT customer.CustomerId FROM [customer] " _
                   & "LEFT JOIN [goods] ON customer.CustomerId = goods.CustomerId " _
                   & "WHERE goods.CustomerId Is Null"

            ' Set the SelectCommand of the data adapter.
            myCommand = New System.Data.OleDb.OleDbCommand( _
                        sqlstr, myConnection)
            ' The LEFT JOIN keeps every customer and fills the goods columns with Null where no
            ' goods row matches. The Is Null filter therefore leaves only customer IDs that no
            ' goods row references.
            myAdapter.SelectCommand = myCommand

            '	セット先データセットを作成
            dsGet = New DataSet

            ' A single counter covers the read and every delete, so failures across many customers
            ' add up toward the MaxFree100 limit.
            Dim lngCnt As Integer
            While True
                Try
                    ' customerテーブルの全レコードを取得
                    myAdapter.Fill(dsGet, "[CustomerId]")
                    ' The result table is registered as [CustomerId] but is read below as
                    ' Tables(0).
                    Exit While
                Catch ex As Exception
                    If ex.Message Like "*パス名に間違いがないこと*" _
                        Or ex.Message Like "*が見つかりませんでした*" Then
                        Throw New ApplicationException("データベースが見つかりませんでした。" & vbCrLf & ex.Message)
                    ElseIf ex.Message Like "*メモリ*" _
                        OrElse ex.Message <> "" Then
                        PCInfo(ex.Message & vbCrLf & sqlstr)
                        lngCnt += 1
                        Thread.Sleep(MaxFree100)
                        If lngCnt > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    Else
                        lngCnt += 1
                        Thread.Sleep(MaxFree100)
                        Application.DoEvents()
                        If lngCnt > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    End If
                End Try
            End While

            ' When nothing qualifies, the user gets an information box and no delete runs.
            If dsGet Is Nothing = True OrElse dsGet.Tables(0).Rows.Count = 0 Then
                MsgBox("不要なデータはありませんでした。", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "顧客データ削除")
            Else

                ' DefaultButton2 makes No the default, so only an explicit Yes deletes anything.
                ' The prompt shows the count, e.g. 3 rows gives 不要なデータが3件あります.
                If MsgBox("不要なデータが" & dsGet.Tables(0).Rows.Count.ToString & "件あります。" & vbCrLf & vbCrLf _
                        & "本当に削除しますか？", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.SystemModal Or MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "顧客データ削除") = MsgBoxResult.Yes Then
                    For i As Integer = 0 To dsGet.Tables(0).Rows.Count - 1
                        ' The ID goes in without quotes, as a numeric literal, so CustomerId must
                        ' hold a number for the statement to parse.
                        sqlDel = "DELETE FROM customer WHERE CustomerId = " & dsGet.Tables(0).Rows(i).Item(0).ToString.Trim & ""
                        While True
                            Try
                                '***** データベースオープン *****
                                myConnection.Open()

                                '***** 更新コマンドイニシャライズ *****
                                myCmd.CommandText = sqlDel
                                myCmd.Connection = myConnection

                                '***** 更新SQL実行 *****
                                myCmd.ExecuteScalar()

                                '***** データベースクローズ *****
                                myConnection.Close()
                                Exit While

                            Catch ex As Exception
                                myConnection.Close()
                                If ex.Message Like "*パス名に間違いがないこと*" _
                                    Or ex.Message Like "*が見つかりませんでした*" Then
                                    ' A missing database ends the method after a message.
                                    ' Customers deleted earlier in the loop stay deleted, and the
                                    ' later ones are skipped.
                                    MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message _
                                        , MsgBoxStyle.Exclamation, "確認メッセージ")
                                    Exit Sub
                                ElseIf ex.Message Like "*クエリ式*" Then
                                    Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                                ElseIf ex.Message Like "*インデックス、主キー、またはリレーションシップで値が重複している*" Then
                                    Throw New ApplicationException("データベース重複登録エラー！ " & vbCrLf & ex.Message)
                                End If

                                ' Other errors retry the same customer's delete before the loop
                                ' moves on to the next one.
                                Thread.Sleep(MaxFree100)
                                myConnection.Close()
                                '*****************************
                                Application.DoEvents()
                                '*****************************
                                lngCnt += 1
                                If lngCnt > MaxFree100 Then
                                    Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                                End If
                            End Try
                        End While
                    Next
                End If
            End If
        End SyncLock
    End Sub

    ' 注文データの一時保留ステイタス変更
    Public Shared Sub UpdateIsSuspended(ByVal OrderID As String, ByVal toStatus As Boolean)
        ' Sets isSuspended to toStatus, touching only rows currently in the opposite state. For
        ' example, toStatus True gives strWhere False, so both statements filter on isSuspended =
        ' False and set it to True. A repeat call with True matches no rows.
        SyncLock objLock
            Dim sqlstr As String
            Dim sqlGetVal As String
            Dim dsGet As DataSet
            Dim myCommand As System.Data.OleDb.OleDbCommand
            Dim strWhere As Boolean
            '***** OrderByReportからデータ読込み *****
            strWhere = Not toStatus
            ' Concatenating a Boolean yields the text True or False, which the SQL accepts as
            ' boolean literals.
            sqlstr = "SELECT * FROM OrderByReport " _
                   & "WHERE OrderID = '" & Replace(OrderID, "'", "''") & "'" _
                   & " AND isSuspended = " & strWhere

            ' Set the SelectCommand of the data adapter.
            myCommand = New System.Data.OleDb.OleDbCommand( _
                        sqlstr, myConnection)
            myAdapter.SelectCommand = myCommand

            '	セット先データセットを作成
            dsGet = New DataSet

            Dim lngCnt As Integer
            While True
                Try
                    ' OrderByReportテーブルの全レコードを取得
                    myAdapter.Fill(dsGet, "[OrderByReport]")
                    Exit While
                Catch ex As Exception
                    If ex.Message Like "*パス名に間違いがないこと*" _
                        Or ex.Message Like "*が見つかりませんでした*" Then
                        Throw New ApplicationException("データベースが見つかりませんでした。" & vbCrLf & ex.Message)
                    ElseIf ex.Message Like "*メモリ*" _
                        OrElse ex.Message <> "" Then
                        PCInfo(ex.Message & vbCrLf & sqlstr)
                        lngCnt += 1
                        Thread.Sleep(MaxFree100)
                        If lngCnt > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    Else
                        lngCnt += 1
                        Thread.Sleep(MaxFree100)
                        Application.DoEvents()
                        If lngCnt > MaxFree100 Then
                            Throw New ApplicationException("データベース読み出しでエラーが発生しました。" & vbCrLf & ex.Message)
                        End If
                    End If
                End Try
            End While

            ' The UPDATE reuses the same OrderID and state filter as the select.
            If Not dsGet Is Nothing Then
                sqlGetVal = "UPDATE OrderByReport " _
                    & "SET isSuspended = " _
                    & toStatus _
                    & " WHERE OrderID = '" & Replace(OrderID, "'", "''") & "'" _
                    & " AND isSuspended = " & strWhere
            End If

            ' This loop uses the same retry pattern as the read, and its counter continues from
            ' any failures there. Success leaves the method directly.
            While True
                Try
                    '***** データベースオープン *****
                    myConnection.Open()

                    '***** 更新コマンドイニシャライズ *****
                    myCmd.CommandText = sqlGetVal
                    myCmd.Connection = myConnection

                    '***** 更新SQL実行 *****
                    myCmd.ExecuteScalar()

                    '***** データベースクローズ *****
                    myConnection.Close()
                    Exit Sub

                Catch ex As Exception
                    myConnection.Close()
                    ' A missing database shows the network message and returns without updating,
                    ' and a query expression error is rethrown. With no duplicate-key branch here,
                    ' such an error is retried like any other.
                    If ex.Message Like "*パス名に間違いがないこと*" _
                        Or ex.Message Like "*が見つかりませんでした*" Then
                        MsgBox("SymerenDatabase.mdbのあるＰＣとのネットワーク接続を確認してください。" & vbCrLf & ex.Message _
                            , MsgBoxStyle.Exclamation, "確認メッセージ")
                        Exit Sub
                    ElseIf ex.Message Like "*クエリ式*" Then
                        Throw New ApplicationException("データベース登録エラー！ " & vbCrLf & ex.Message)
                    End If

                    Thread.Sleep(MaxFree100)
                    myConnection.Close()
                    '*****************************
                    Application.DoEvents()
                    '*****************************
                    lngCnt += 1
                    If lngCnt > MaxFree100 Then
                        Throw New ApplicationException("データベース書き込みでエラーが発生しました。" & vbCrLf & ex.Message)
                    End If
                End Try
            End While
        End SyncLock
    End Sub

    ' 機能利用統計情報のトレース　(2023.1.13)
    Public Shared Sub Trace_Log(mname As String, act As String, status As String)
        ' Records one usage event in the trace table, together with the seconds elapsed since the
        ' previous event. It then stores the current time in exemanage row ExecID 3 as the new
        ' reference point.
        Dim sqlstr As String
        Dim dsData As DataSet
        Dim ts As TimeSpan

        ' The previous time is read before it is overwritten at the end. Reversing that order
        ' would make every elapsed value close to zero.
        dsData = ReadDB("Select ExecTime From exemanage Where ExecID = 3", "exemanage")
        'データ有り
        If Not dsData Is Nothing Then
            ' When ReadDB returns Nothing, ts stays a zero TimeSpan and acttime is written as 0.
            ts = Now.Subtract(dsData.Tables(0).Rows(0).Item(0))
        End If

        ' Now is inserted as text in the current culture's date format, and so is the ExecTime
        ' update below. SellerID, PasswordID and the three arguments have their quotes doubled.
        ' Parameters.Version and Parameters.UserID go in as they are, and TraceStatus goes in
        ' unquoted.
        sqlstr = "insert into trace (sttime, version, sellerID, userID, passwordID, mname, act, status, operation, acttime) Values ('" & Now & "', '" & Parameters.Version & "'"
        sqlstr = sqlstr & ", '" & Replace(SellerID, "'", "''") & "', '" & Parameters.UserID & "', '" & Replace(PasswordID, "'", "''") & "', '" & Replace(mname, "'", "''") & "', '" & Replace(act, "'", "''") & "', '" & Replace(status, "'", "''") & "', " & TraceStatus
        ' TotalSeconds is turned into a string and then into an Integer, which rounds to a whole
        ' number, e.g. 75.6 seconds becomes 76.
        sqlstr = sqlstr & ", " & CInt(ts.TotalSeconds.ToString) & ")"

        ' The insert is written first, and the reference time is updated only afterwards, by a
        ' second, separate write.
        WriteDB(sqlstr)
        sqlstr = "Update exemanage Set ExecTime = '" & Now & "' Where ExecID = 3"
        WriteDB(sqlstr)

    End Sub
    ''' <summary>
    ''' 同じASIN, Condition, Commentの項目をチェック
    ''' </summary>
    ''' <returns>True='存在する' False='存在しない'</returns>
    Public Shared Function CheckSameAsinCond(asin As String, cond As String, comment As String, isFba As Boolean) As Boolean
        ' Tells whether an in-stock goods row already has the same ASIN, condition, note and FBA
        ' or non-FBA kind.
        Dim strSql As String                ' SQL
        Dim dsData As DataSet

        Dim condValue As Long
        ' A condition that is not a plain integer, such as "new" or "1.5", returns False before
        ' any query runs. Parsing with the invariant culture keeps the SQL literal a bare integer,
        ' e.g. " 11" becomes 11.
        If Not Long.TryParse(cond, System.Globalization.NumberStyles.Integer, System.Globalization.CultureInfo.InvariantCulture, condValue) Then
            Return False
        End If

        ' Only rows with Quantity above zero are fetched. The note and FBA kind are then checked
        ' in code.
        strSql = "Select SKU, [Item-note], Media From goods where goods.Quantity>0 and [Product-id] = '" & Replace(asin, "'", "''") & "' and [Item-condition] = " & condValue.ToString(System.Globalization.CultureInfo.InvariantCulture)

        dsData = ReadDB(strSql, "goods")

        ' When ReadDB returns Nothing, the item is treated as absent.
        If dsData Is Nothing Then
            Return False
        Else
            For Each d As DataRow In dsData.Tables("goods").Rows
                ' Notes are compared after trimming both sides. The FBA test compares whether
                ' Media is exactly "FBA" against isFba, e.g. Media "FBA" with isFba False gives
                ' True = False, so that row does not match.
                If d("Item-note").ToString.Trim = comment.Trim AndAlso (d("Media").ToString.Trim = "FBA") = isFba Then
                    Return True
                End If
            Next
            Return False
        End If

    End Function

End Class

End Namespace
