' Imports mails that hold search-checker results and adds each item they list to the tab that
' matches its rank text and condition, using the form's existing add-button handler. A check box
' shows or hides the button that starts the import. Two context menu handlers open a web video and
' show the price-processing record of the selected grid row. A helper validates the check digit of
' a 13-digit JAN code.
Imports System.Text.RegularExpressions
Imports System.Net.Http
Imports Newtonsoft
Imports System.Web

Imports Symeren
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Imports System.Text.Json


Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads mails from UtilSymeren.getMail(1), keeps those whose subject contains the checker
    ''' result title, and adds each item in the body to the tab whose title matches its rank and
    ''' condition. The state variables live outside the line loop, so the purchase, rank and input
    ''' values can come on separate lines. The purchase line must come first.
    ''' </summary>
    Private Sub BtnMailAllR_Click(sender As System.Object, e As System.EventArgs) Handles BtnMailAllR.Click

        ' The outer Try reports any unexpected error through ErrorHandler, and the Finally puts
        ' the cursor back however the import ends.
        Try

            Dim Coment As String

            Dim New_Coment As String
            Dim ConditionName As String
            Dim NewConditionName As String
            Dim ConditionNote As String
            Dim TabPage As TabPage
            Dim TabPageText As String

            Dim MailID As String
            Dim ReceivedDate As Date
            Dim Subject As String
            Dim Body As String

            ' The combo selection is used in place of the rank text when a mail line says there is
            ' no rank; a single space counts as no selection.
            Dim Category As String = cmbGene.SelectedItem.ToString

            If Category = " " Then
                MsgBox("カテゴリー未取得時選択カテゴリーが選択されていません", MsgBoxStyle.OkOnly, "確認メッセージ")
                Exit Sub
            End If
            If MsgBoxResult.Cancel = MsgBox("メール受信を開始しますか", MsgBoxStyle.OkCancel, "確認メッセージ") Then
                Exit Sub
            End If

            Cursor = Cursors.WaitCursor

            Dim listStr As List(Of String())
            ' Each entry is an array of mail fields read by index below: received date, ID,
            ' subject, body, and the values in fields 5 and 6.
            listStr = UtilSymeren.getMail(1)

            Dim ExistsFlag As Integer
            Dim 途中終了 As Integer = 0
            For Each csvLine As String() In listStr
                ' Only mails whose subject, field 3, contains the checker result title are
                ' processed; all others are skipped.
                If csvLine.Length > 5 AndAlso csvLine(3).Contains("せど楽チェッカー　検索結果") Then
                    ReceivedDate = csvLine(0)
                    MailID = csvLine(1)
                    Body = csvLine(2)
                    Subject = csvLine(3)
                    Body = csvLine(4)

                    Dim OrosiUtiDate As String = csvLine(5)
                    Dim 出品期間 As String = csvLine(6)

                    UtilSymeren.ErrorLog("Target ID:" & MailID & " Date:" & ReceivedDate & " Subject:" & Subject, False)

                    ' The body is split on carriage returns only, so a line may still start with a
                    ' line feed; the Trim calls and Contains tests tolerate it.
                    Dim Comments As String() = Body.Split(ControlChars.Cr)
                    For Each Comment As String In Comments
                        Try
                            ' A purchase line must split on an ASCII colon into exactly two parts.
                            ' Its condition sets two parts of the tab title, for example "良い"
                            ' gives "・Ｕ" and "良", while "新品" gives "・" and "新品". An unknown
                            ' condition empties both, so following lines are ignored until the
                            ' next valid purchase line.
                            If Comment.Contains("購入") AndAlso Not Comment.Contains("非購入") AndAlso Comment.Split(":").Length = 2 Then
                                NewConditionName = Comment.Split(":")(1).Trim
                                Select Case NewConditionName
                                    Case "新品"
                                        NewConditionName = "新品"
                                        ConditionName = "・"
                                    Case "ほぼ新品"
                                        NewConditionName = "ほ"
                                        ConditionName = "・Ｕ"
                                    Case "非常に良い"
                                        NewConditionName = "非"
                                        ConditionName = "・Ｕ"
                                    Case "良い"
                                        NewConditionName = "良"
                                        ConditionName = "・Ｕ"
                                    Case "可"
                                        NewConditionName = "可"
                                        ConditionName = "・Ｕ"
                                    Case Else
                                        NewConditionName = ""
                                        ConditionName = ""
                                End Select
                            End If
                            ' Rank text is taken only once per item, after a condition is known
                            ' and while no rank is held yet. Plain VB string comparison treats an
                            ' unset string as "", so the first pass works.
                            If NewConditionName <> "" And New_Coment = "" Then
                                Dim Pattern As String = "位(.*)"
                                Dim ポイント As Regex
                                ポイント = New Regex(Pattern, RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                                Dim ポイントResult As Match = ポイント.Match(Comment)

                                If ポイントResult.Success Then
                                    ' Example: "12位(和書) 他" gives "(和書) 他", the first character is
                                    ' removed to give "和書) 他", and the cut at the first ")" leaves
                                    ' "和書".
                                    New_Coment = ポイントResult.Groups(1).Value.Trim
                                    New_Coment = New_Coment.Remove(0, 1) ')を削除
                                    New_Coment = New_Coment.Trim(")")
                                    If New_Coment.IndexOf(")") > 0 Then
                                        New_Coment = New_Coment.Substring(0, New_Coment.IndexOf(")"))
                                    End If
                                End If
                                ' A "ランクなし" line replaces any parsed rank with the category chosen
                                ' in the combo box.
                                If Comment.Contains("ランクなし") Then
                                    New_Coment = Category
                                End If
                            End If

                            ' The item code is taken only after a condition line, by dropping a
                            ' fixed number of leading characters from the input or ASIN line.
                            If NewConditionName <> "" Then
                                If Comment.Contains("入力：") Then
                                    Coment = Comment.Substring(4).Trim
                                ElseIf Comment.Contains("ASIN") Then
                                    Coment = Comment.Substring(6).Trim
                                End If
                            End If


                            ' An item is added only when both the code and the rank text are set.
                            ' Example: rank "和書", "・Ｕ" and "良" must match a tab titled "和書・Ｕ良".
                            If Coment <> "" And New_Coment <> "" Then
                                ExistsFlag = 1
                                For Each Tbp As TabPage In tabComment.TabPages
                                    If Tbp.Text = New_Coment & ConditionName & NewConditionName Then
                                        TabPage = Tbp
                                        ExistsFlag = 0
                                    End If
                                Next

                                ' With no matching tab, the selected tab is left as it is, so the
                                ' item still goes to the previously selected tab. The problem is
                                ' logged, and the import stops after the rest of this mail has
                                ' been read.
                                If ExistsFlag = 1 Then
                                    TabPageText = Coment & "は、カテゴリーまたはコンディション（" & New_Coment & ConditionName & NewConditionName & "）が未登録だったので、直前のコンディションが選択されました。"
                                    UtilSymeren.ErrorLog(TabPageText, False)
                                    途中終了 = 1
                                Else
                                    tabComment.SelectedTab = TabPage
                                End If

                                txtInput.Text = Coment

                                ' Adding works by filling txtInput and calling the add button's
                                ' handler, so the item goes through the same path as a manual
                                ' entry.
                                Me.btnTuika_Click(sender, e)

                                ' Lets the form process pending messages so the grid and tabs
                                ' redraw between items.
                                Application.DoEvents()

                                ' Clearing the state means each later item needs its own purchase
                                ' line and rank before it is added.
                                NewConditionName = ""
                                Coment = ""
                                New_Coment = ""
                            End If

                        Catch ex As Exception
                            ' A failing line is logged with the current state, and the state is
                            ' reset so the next lines of the mail are still read.
                            UtilSymeren.ErrorLog("コメントを取得できませんでした。" _
                                & "[" & NewConditionName & "]" _
                                & "[" & Coment & "]" _
                                & "[" & New_Coment & "]" _
                                & "[" & ConditionNote & "]", False)
                            NewConditionName = ""
                            Coment = ""
                            New_Coment = ""
                            ConditionNote = ""
                            ExistsFlag = 1
                        End Try
                    Next

                    ' Saves the date and ID of the mail just processed in the shared Parameters.
                    Parameters.QuatetiaReceivedDate = ReceivedDate
                    Parameters.QuatetiaMessageID = MailID
                End If

                ' Checked after each mail, so items before the unmatched one and the rest of that
                ' mail are already added when the import stops.
                If 途中終了 = 1 Then
                    MsgBox(TabPageText & vbCrLf & vbCrLf & "読み込み処理を中止します。", MsgBoxStyle.OkOnly, "確認メッセージ")
                    Exit Sub
                End If
            Next

            MsgBox("終了しました。", MsgBoxStyle.OkOnly, "確認メッセージ")


        Catch ex As Exception

            ErrorHandler.ProcessError(ex, "メール全受信でエラーが発生しました。", "メール全受信エラー")

        Finally
            Cursor = Cursors.Default
        End Try
    End Sub


    ''' <summary>
    ''' The import button is visible exactly when the check box is checked.
    ''' </summary>
    Private Sub chkMailAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkMailAll.CheckedChanged
        If chkMailAll.Checked = True Then
            BtnMailAllR.Visible = True
        Else
            BtnMailAllR.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Hands a fixed web address to the system shell, which opens it in the default handler.
    ''' </summary>
    Private Sub 動画説明はここをクリックToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 動画説明はここをクリックToolStripMenuItem.Click
        System.Diagnostics.Process.Start("http://www.youtube.com/watch?feature=player_embedded&v=b_FPMIuPaDY")
    End Sub

    ''' <summary>
    ''' Shows the processing record of the selected grid row, built from its goods and price data.
    ''' </summary>
    Private Sub 価格最適化処理内容確認表示ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles 価格最適化処理内容確認表示ToolStripMenuItem.Click
        Try
            Dim okSyuppin As SyuppinGoodsInfo

            ' 選択された行の商品情報を取得
            If dgvInputData.SelectedRows.Count = 0 Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            ' A selected row with no backing item in the data source list, such as a trailing
            ' empty row, is rejected before indexing the list.
            If dgvInputData.SelectedRows(0).Index >= datasource.List.Count Then
                MsgBox("表示する行を青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            okSyuppin = datasource.List(dgvInputData.SelectedRows(0).Index)

            ' The record needs an ASIN, so it is shown only after the data fetch has filled one
            ' in.
            If okSyuppin.ASIN Is Nothing OrElse okSyuppin.ASIN.Trim.Length = 0 Then
                MsgBox("ASINが取得できていません。データ取得を実行してください", MsgBoxStyle.Information, "確認メッセージ")
                Exit Sub
            End If

            ' The text joins the title, condition, ASIN and SKU with the five processing record
            ' strings, which are appended with no separators.
            Dim str As String = "疾風出品" & vbCrLf _
                & okSyuppin.タイトル & vbCrLf _
                & okSyuppin.せど楽ｺﾝﾃﾞｨｼｮﾝ & " " _
                & okSyuppin.ASIN & vbCrLf _
                & okSyuppin.SKU & vbCrLf _
                & "------------------------------------------------------------------------" & vbCrLf & vbCrLf _
                & okSyuppin.GD.ProcRec1 _
                & okSyuppin.GD.ProcRec2 _
                & okSyuppin.GD.ProcRec3 _
                & okSyuppin.GD.ProcRec4 _
                & okSyuppin.GD.ProcRec5

            ' Ends with the revised price, the actual shipping charge and the application version.
            str = str & vbCrLf & "改後価格:" & okSyuppin.PC.Price & "+" & okSyuppin.実際送料 & "円" & vbCrLf & Parameters.Version

            MsgBox(str, MsgBoxStyle.Information, "せど楽")

        Catch ex As Exception
            UtilSymeren.ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Checks a 13-digit JAN code: each of the first 12 digits is weighted 1 at even and 3 at odd
    ''' zero-based positions, and the check digit must equal (10 - sum mod 10) mod 10. Example:
    ''' 4901234567894 gives 24 + 3 × 34 = 126, and (10 - 6) mod 10 = 4 matches the last digit.
    ''' </summary>
    Private Function IsValidJAN(ByVal jan As String) As Boolean
        Dim result As Boolean
        Const modBase As Integer = 10
        Dim checkDigit As Integer
        Dim sum As Integer
        Dim dg As Char
        Dim i As Integer

        ' Any input that is not 13 characters long or not numeric returns False without computing
        ' a sum.
        If jan.Length = 13 And IsNumeric(jan) Then
            dg = jan(12)

            'チェックデジットの取得
            checkDigit = Integer.Parse(dg.ToString)

            'チェック数字を除く12桁の数字から
            '奇数桁目の数字の和と偶数桁目の数字(3をかける)の和の計算
            For i = 0 To 11
                dg = jan(i)
                sum += If(i Mod 2 = 0, Integer.Parse(dg.ToString), _
                           Integer.Parse(dg.ToString) * 3)
            Next

            'm=10 の時
            '3c ≡ (-b) mod 10
            '10-(bの一の位) をして、さらに10≡0 mod 10 であるから、
            '一の位が0なら0のままにしておく
            result = checkDigit = (modBase - sum Mod modBase) Mod modBase
        Else
            result = False
        End If

        Return result
    End Function
End Class
End Namespace
