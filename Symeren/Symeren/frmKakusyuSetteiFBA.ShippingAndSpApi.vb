' Edits the shipping and SP-API part of the FBA settings form. UpDateA escapes single quotes and
' builds a select/update pair for one row of the Parameters table. Two change handlers copy the
' method and company text into the arrays for the three "other" delivery tabs. ChangeTabname
' renames those tabs from Parameters. It also patches the open order-edit form's shipping-company
' combo to match. The SP-API test button runs a product lookup with the entered refresh token and,
' on success, turns the SP-API flag on.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.Json
Imports System.Net.Http
Imports System.Web
Imports System.Security.Cryptography
Imports Newtonsoft.Json.Linq
Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both strings are escaped by doubling single quotes before they go into the SQL text. The
    ''' unescaped Key is passed on as the third argument, so ReadWriteParameters receives the raw
    ''' key alongside the two statements.
    ''' </summary>
    Private Shared Sub UpDateA(ByVal Key As String, ByVal Value As String)

        Value = Replace(Value, "'", "''") 'SQLで構文として扱われる「'」を「''」とする
        Dim safeKey As String = Replace(Key, "'", "''")

        Dim RW_Select As String = "Select * From [Parameters] Where [Key] = '" & safeKey & "'"
        Dim RW_Update As String = "Update [Parameters] Set [A] = '" & Value & "' Where [Key] = '" & safeKey & "'"
        UtilSymeren.ReadWriteParameters(RW_Select, RW_Update, Key)

    End Sub

    Private Sub btnShipGroupClear_Click(sender As System.Object, e As System.EventArgs) Handles btnShipGroupClear.Click
        cmbShipGroup.SelectedIndex = -1
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        SaveYobiA()
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        LoadYobiA()
    End Sub

    Private Sub txtShipMethod_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtShipMethod.TextChanged
        ' Tab pages are 0-based but the delivery constants are compared 1-based, so one is added.
        ' Only the three "other" tabs store anything, and the other tabs ignore edits here.
        Dim idx As Int32 = tbpDelivCompGreet.SelectedIndex + 1
        Select Case idx
            Case UtilSymeren.DELIVERY_OTHER1, UtilSymeren.DELIVERY_OTHER2, UtilSymeren.DELIVERY_OTHER3
                ' Converts the 1-based tab number to a slot in otherShipMethodName. For example,
                ' if DELIVERY_FIRST_OTHER equals DELIVERY_OTHER1, the first "other" tab writes
                ' slot 0.
                Dim otherIdx As Int32 = idx - UtilSymeren.DELIVERY_FIRST_OTHER
                otherShipMethodName(otherIdx) = txtShipMethod.Text.Trim()
        End Select
    End Sub
    Private Sub cmbShipCompany_TextChanged(sender As System.Object, e As System.EventArgs) Handles cmbShipCompany.TextChanged
        Dim idx As Int32 = tbpDelivCompGreet.SelectedIndex + 1
        Select Case idx
            Case UtilSymeren.DELIVERY_OTHER1, UtilSymeren.DELIVERY_OTHER2, UtilSymeren.DELIVERY_OTHER3
                ' Same index mapping as the ship-method handler. The company text is stored
                ' untrimmed, unlike the method name.
                Dim otherIdx As Int32 = idx - UtilSymeren.DELIVERY_FIRST_OTHER
                otherDeliveryName(otherIdx) = cmbShipCompany.Text
        End Select
    End Sub


    Private Sub ChangeTabname()

        '設定したタブの数
        Dim retTabcnt As Integer = 0

        '出荷会社のコンボを更新しないかもしれない条件⇒フォームフラグで受注編集が開かれていない

        Dim changeComboCompany As Boolean = False
        ' The selection is captured before any items are replaced, because RemoveAt on a selected
        ' item can move or clear it.
        Dim curSelCompanyIndex As Integer = 0
        If Not (ptrJutyu Is Nothing) Then
            If 0 < ptrJutyu.cmbShippmentCompany.Items.Count Then
                '受注編集は開かれている。出荷会社更新フラグON
                changeComboCompany = True
                '受注編集は開かれており、コンボボックスの内容が変わるかもしれないので、カレントを保存する。
                curSelCompanyIndex = ptrJutyu.cmbShippmentCompany.SelectedIndex
            End If
        End If

        'その他1
        If Not tbpOther1.Text = Parameters.ShipMethod Then
            ' An empty stored name falls back to the default caption, so the tab is never left
            ' blank.
            tbpOther1.Text = If(Parameters.ShipMethod = "", "その他1", Parameters.ShipMethod)
            '受注編集の出荷先コンボ更新
            If changeComboCompany = True Then
                ' The combo is 0-based and the constant is 1-based. Removing and reinserting at
                ' the same position keeps every other item's index unchanged.
                ptrJutyu.cmbShippmentCompany.Items.RemoveAt(UtilSymeren.DELIVERY_OTHER1 - 1)
                ptrJutyu.cmbShippmentCompany.Items.Insert(UtilSymeren.DELIVERY_OTHER1 - 1, tbpOther1.Text)
                'カレントインデックスの復元
                ptrJutyu.cmbShippmentCompany.SelectedIndex = curSelCompanyIndex
            End If
            ' Counts renamed tabs so the checkbox caption is only rebuilt when a caption actually
            ' changed.
            retTabcnt = retTabcnt + 1
        End If

        'その他2
        If Not tbpOther2.Text = Parameters.ShipMethod2 Then
            tbpOther2.Text = If(Parameters.ShipMethod2 = "", "その他2", Parameters.ShipMethod2)
            '受注編集の出荷先コンボ更新
            If changeComboCompany = True Then
                ptrJutyu.cmbShippmentCompany.Items.RemoveAt(UtilSymeren.DELIVERY_OTHER2 - 1)
                ptrJutyu.cmbShippmentCompany.Items.Insert(UtilSymeren.DELIVERY_OTHER2 - 1, tbpOther2.Text)
                'カレントインデックスの復元
                ptrJutyu.cmbShippmentCompany.SelectedIndex = curSelCompanyIndex
            End If
            retTabcnt = retTabcnt + 1
        End If

        'その他3
        If Not tbpOther3.Text = Parameters.ShipMethod3 Then
            tbpOther3.Text = If(Parameters.ShipMethod3 = "", "その他3", Parameters.ShipMethod3)
            '受注編集の出荷先コンボ更新
            If changeComboCompany = True Then
                ptrJutyu.cmbShippmentCompany.Items.RemoveAt(UtilSymeren.DELIVERY_OTHER3 - 1)
                ptrJutyu.cmbShippmentCompany.Items.Insert(UtilSymeren.DELIVERY_OTHER3 - 1, tbpOther3.Text)
                'カレントインデックスの復元
                ptrJutyu.cmbShippmentCompany.SelectedIndex = curSelCompanyIndex
            End If
            retTabcnt = retTabcnt + 1
        End If

        '少なくとも1つのタブ名が設定されていれば
        If 0 < retTabcnt Then
            ' Uses the currently selected tab's caption, which may be one just renamed above.
            ckbDeliveryAuto.Text = tbpDelivCompGreet.SelectedTab.Text + "を標準として設定する。"
        End If

    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        Try
            ' Opens the consent page in the default browser. Any failure to launch is shown as the
            ' raw exception text.
            System.Diagnostics.Process.Start("https://sellercentral.amazon.co.jp/apps/authorize/consent?application_id=YOUR_APPLICATION_ID")
        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnSPAPITest_Click(sender As Object, e As EventArgs) Handles btnSPAPITest.Click
        ' The cursor is saved so the Finally block can restore it however the test ends.
        Dim cursor = Me.Cursor
        Dim rrToken As String = txtRefreshToken.Text.Trim()
        ' A blank token returns silently, with no message and no state change.
        If rrToken = "" Then
            Exit Sub
        End If

        Try
            ' Disabling the button blocks a second click while the blocking call runs.
            btnSPAPITest.Enabled = False
            Me.Cursor = Cursors.WaitCursor

            Dim retStr As String = UtilAzure.ExcuteSpApiGetProductTest(Nothing, rrToken)

            ' Only the exact string "OK" counts as success. Any other return value, or an
            ' exception, shows the same failure message and leaves the flags untouched.
            If retStr = "OK" Then
                MsgBox("SP-API接続テストが成功しました。", MsgBoxStyle.Information, "確認メッセージ")
                chkSPAPI.Checked = True
                Parameters.isSPAPI = True
                isTestPass = True
            Else
                MsgBox("SP-API接続テストは失敗しました。", MsgBoxStyle.Information, "確認メッセージ")
            End If
        Catch ex As Exception
            '失敗した
            MsgBox("SP-API接続テストは失敗しました。", MsgBoxStyle.Information, "確認メッセージ")
        Finally
            Me.Cursor = cursor
            btnSPAPITest.Enabled = True
        End Try
    End Sub

    Private Sub cmbAutoSend_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAutoSend.SelectedIndexChanged

    End Sub

    Private Sub grbAMPLogon_Enter(sender As Object, e As EventArgs) Handles grbAMPLogon.Enter

    End Sub

End Class
End Namespace
