' Lets the user choose exactly one product from the match results held in a SyuppinGoodsInfo, and
' writes that choice back into it when the form closes. The constructor fills the checked list
' from SGI.ListMatchRes.Products as "ASIN<tab>Title" lines in the same order, so list positions
' line up with the product list. The ItemCheck handler keeps at most one line checked. FormClosing
' will not let the form close until exactly one line is checked, then copies that ASIN and title
' into SGI. A context menu opens the highlighted line's product page in the browser.
Imports System.Web

Namespace Symeren
Public Class frmSelvotroSyosaiMenu
    Public SelvotroFrm As frmSelvotroSyuppin
    Public SGI As SyuppinGoodsInfo
    Sub New(_SGI As SyuppinGoodsInfo)
        InitializeComponent()
        SGI = _SGI
        ' Each product's own isCheck sets its starting tick, so a product marked by an earlier
        ' close starts out checked.
        For Each rpInfo As Product In SGI.ListMatchRes.Products
            Me.clbSyousai.Items.Add(rpInfo.ASIN & vbTab & rpInfo.Title, rpInfo.isCheck)
        Next
        Me.clbSyousai.ContextMenuStrip = Me.ContextMenuStrip1

        ' With ten or more matches, a web search for SGI.入力 also opens. The text is URL-encoded,
        ' so for example spaces become "+".
        If SGI.ListMatchRes.Products.Count >= 10 Then
            MsgBox("該当する商品が１０件以上あります。Amazonにてご確認ください。", MsgBoxStyle.Information, "確認メッセージ")
            Process.Start("http://www.amazon.co.jp/s/ref=nb_sb_noss_1?__mk_ja_JP=search-alias%3Daps&field-keywords=" & HttpUtility.UrlEncode(SGI.入力))
        End If
    End Sub

    Private Sub AmazonToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AmazonToolStripMenuItem.Click
        Try

            ' Uses the highlighted (selected) line, not the checked one. The text before the tab
            ' is the ASIN.
            If Me.clbSyousai.SelectedItems.Count = 1 Then
                Dim strASIN As String = Me.clbSyousai.SelectedItems(0).ToString.Split(vbTab)(0)
                Process.Start("http://www.amazon.co.jp/gp/product/" & strASIN & "/ref=as_li_tf_tl?ie=UTF8&tag=YOUR_ASSOCIATE_TAG&linkCode=as2&camp=247&creative=1211&creativeASIN=" & strASIN)
            Else
                MsgBox("青く選択してから右クリックしてください。", MsgBoxStyle.Information, "確認メッセージ")
            End If
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub clbSyousai_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbSyousai.ItemCheck
        Try
            ' Only a change from unchecked to checked clears the other lines. The nested ItemCheck
            ' events raised by SetItemChecked carry NewValue Unchecked, so they skip this block.
            If e.NewValue = CheckState.Checked AndAlso e.CurrentValue = CheckState.Unchecked Then
                For Each n As Integer In Me.clbSyousai.CheckedIndices
                    Me.clbSyousai.SetItemChecked(n, False)
                Next
            End If
        Catch ex As Exception
            ErrorLog(ex.ToString, False)
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub frmSelvotroSyosaiMenu_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim SelectedASIN As String
        Dim SelectedTitle As String
        ' Zero or several checked lines cancel the close and keep the form open.
        If Me.clbSyousai.CheckedItems.Count <> 1 Then
            MsgBox("いずれか一つにチェックを付けてください。", MsgBoxStyle.Critical, "警告メッセージ")
            e.Cancel = True
            Exit Sub
        Else
            SelectedASIN = Me.clbSyousai.CheckedItems(0).ToString.Split(vbTab)(0)
            SelectedTitle = Me.clbSyousai.CheckedItems(0).ToString.Split(vbTab)(1)
        End If
        ' Products are matched by ASIN. For example, checking "B01<tab>Foo" while SGI.ASIN is
        ' "B02" rewrites SGI, but confirming the current ASIN leaves SGI as it is. Every
        ' non-matching product has isCheck cleared.
        For Each rpInfo As Product In SGI.ListMatchRes.Products
            If rpInfo.ASIN = SelectedASIN Then
                If rpInfo.ASIN <> SGI.ASIN Then
                    ' The checked index equals the product's position because the list was built
                    ' in Products order.
                    SGI.SelectedIndex = Me.clbSyousai.CheckedIndices(0)
                    SGI.isMulti = False
                    SGI.isGetPrice = False
                    SGI.isGetASIN = True
                    rpInfo.isCheck = True
                    SGI.ASIN = SelectedASIN
                    SGI.タイトル = SelectedTitle
                    SGI.Aｶﾃｺﾞﾘ = ""
                    SGI.GD.ProductId = SelectedASIN
                    SGI.GD.Title = rpInfo.Title
                    ' Price, ranking, cart and competitor fields are blanked because they belonged
                    ' to the previously chosen product.
                    SGI.価格 = ""
                    SGI.ﾗﾝｷﾝｸﾞ = ""
                    SGI.総出品数 = ""
                    SGI.実際送料 = ""
                    SGI.Aｶﾃｺﾞﾘ = ""
                    SGI.新品Cart = ""
                    SGI.中古Cart = ""
                    SGI.他１ｺﾝﾃﾞ = ""
                    SGI.他１価格 = ""
                    SGI.他２ｺﾝﾃﾞ = ""
                    SGI.他２価格 = ""
                    SGI.他３ｺﾝﾃﾞ = ""
                    SGI.他３価格 = ""
                    SGI.他４ｺﾝﾃﾞ = ""
                    SGI.他４価格 = ""
                    SGI.他５ｺﾝﾃﾞ = ""
                    SGI.他５価格 = ""
                End If
            Else
                rpInfo.isCheck = False
            End If
        Next
    End Sub
End Class
End Namespace
