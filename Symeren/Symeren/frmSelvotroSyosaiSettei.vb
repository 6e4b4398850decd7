' Edits settings held in Parameters for one owning frmSelvotroSyuppin. Load parses comma-separated
' strings into checked list boxes, where a leading "#" marks the checked entry. FormClosing writes
' those lists back in the same form and then calls the owner's matching set methods. The category,
' comment, supplementary-comment and mail buttons write to Parameters at once, while numeric list
' additions and removals reach Parameters only when the window closes. The five characters ":",
' "~", "・", "," and "#" are rejected in user text because the stored strings use them as
' separators.
Imports System.Text
Imports Symeren.CoreComponent.Mail
Imports Symeren.DataBase

Namespace Symeren
''' <summary>
''' Settings window tied to one frmSelvotroSyuppin. Every value is read from and written to either the
''' FBA key or the own-shipping key of Parameters, chosen by SelvotroSyuppinFrm.isFBA. Both Load and
''' FormClosing follow this rule.
''' </summary>
Public Class frmSelvotroSyosaiSettei
    ''' <summary>
    ''' Mirrors the categories shown in lstCategory, cmbCategory and cmbHojoCategory.
    ''' btnCategoryHozon_Click and btnSakujo_Click update all four together and rebuild the stored
    ''' comma list from this one.
    ''' </summary>
    Dim CategoryList As New List(Of String)
    ''' <summary>
    ''' The owning listing form, set once by the constructor. Its isFBA flag chooses which keys are
    ''' read and written, and its CommentDic, CommentHojoDic and SKUPreList are edited directly
    ''' through this reference.
    ''' </summary>
    Private SelvotroSyuppinFrm As frmSelvotroSyuppin

    Public Sub New(_SelvotroSyuppin As frmSelvotroSyuppin)
        InitializeComponent()
        SelvotroSyuppinFrm = _SelvotroSyuppin
        Dim shipGroupText As String = Parameters.ShipGroup
        cmbShipGroup.Items.Clear()
        Dim hasShipGroup As Boolean = False
        ' Parameters.ShipGroup is a tab-separated list, and empty pieces are skipped. For example
        ' "A<tab><tab>B" gives the two items A and B.
        For Each itm As String In shipGroupText.Split(CChar(vbTab))
            If itm <> "" Then
                cmbShipGroup.Items.Add(itm)
                hasShipGroup = True
            End If
        Next
        ' The combo is enabled only when at least one group was added. The saved SelvotroShipGroup
        ' is preselected only when it is not empty.
        If hasShipGroup Then
            cmbShipGroup.Enabled = True
            If Parameters.SelvotroShipGroup <> "" Then
                cmbShipGroup.SelectedItem = Parameters.SelvotroShipGroup
            End If
        Else
            cmbShipGroup.Enabled = False
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Each list is serialised as every item, trimmed, followed by a comma, with "#" in front of
    ''' checked items; the last comma is then cut. For example, items 500 and 1000 with 1000 checked
    ''' give "500,#1000". Each block writes its FBA or own-shipping key first and only then calls
    ''' the owner's matching set method, so that call finds the new value already in Parameters.
    ''' </summary>
    Private Sub frmSelvotroSyosaiSettei_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dim sbSiireKingaku As New StringBuilder
        For Each itm In clbSiireKingaku.Items
            ' IndexOf returns the first match. When two items hold the same text, both take the
            ' checked state of the first one.
            If clbSiireKingaku.GetItemChecked(clbSiireKingaku.Items.IndexOf(itm)) Then
                sbSiireKingaku.Append("#" & itm.ToString.Trim & ",")
            Else
                sbSiireKingaku.Append(itm.ToString.Trim & ",")
            End If
        Next
        ' An empty list has no trailing comma to cut, so the separate branch stores "" instead of
        ' calling Remove with a length of -1.
        If sbSiireKingaku.Length > 0 Then
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBASiireKingaku = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            Else
                Parameters.SelvotroSiireKingaku = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            End If
        Else
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBASiireKingaku = ""
            Else
                Parameters.SelvotroSiireKingaku = ""
            End If
        End If
        SelvotroSyuppinFrm.setSiireKingaku()
        SelvotroSyuppinFrm.setCategory()

        ' The same builder is reused for the remaining lists. Haisouryou is written only in
        ' own-shipping mode; in FBA mode Load leaves that list empty and hidden, so the stored
        ' own-shipping value is left as it was.
        sbSiireKingaku = New StringBuilder
        For Each itm In clbHaisouryou.Items
            If clbHaisouryou.GetItemChecked(clbHaisouryou.Items.IndexOf(itm)) Then
                sbSiireKingaku.Append("#" & itm.ToString.Trim & ",")
            Else
                sbSiireKingaku.Append(itm.ToString.Trim & ",")
            End If
        Next
        If sbSiireKingaku.Length > 0 Then
            If Not SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroHaisouryou = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            End If
        Else
            If Not SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroHaisouryou = ""
            End If
        End If
        SelvotroSyuppinFrm.setHaisouryou()

        sbSiireKingaku = New StringBuilder
        For Each itm In clbKagenKakaku.Items
            If clbKagenKakaku.GetItemChecked(clbKagenKakaku.Items.IndexOf(itm)) Then
                sbSiireKingaku.Append("#" & itm.ToString.Trim & ",")
            Else
                sbSiireKingaku.Append(itm.ToString.Trim & ",")
            End If
        Next
        If sbSiireKingaku.Length > 0 Then
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAKagenKakaku = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            Else
                Parameters.SelvotroKagenKakaku = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            End If
        Else
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAKagenKakaku = ""
            Else
                Parameters.SelvotroKagenKakaku = ""
            End If
        End If
        SelvotroSyuppinFrm.setKagenKakaku()

        sbSiireKingaku = New StringBuilder
        For Each itm In clbJogenKakaku.Items
            If clbJogenKakaku.GetItemChecked(clbJogenKakaku.Items.IndexOf(itm)) Then
                sbSiireKingaku.Append("#" & itm.ToString.Trim & ",")
            Else
                sbSiireKingaku.Append(itm.ToString.Trim & ",")
            End If
        Next
        If sbSiireKingaku.Length > 0 Then
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAJogenKakaku = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            Else
                Parameters.SelvotroJogenKakaku = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            End If
        Else
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAJogenKakaku = ""
            Else
                Parameters.SelvotroJogenKakaku = ""
            End If
        End If
        SelvotroSyuppinFrm.setJogenKakaku()

        ' Only the first checked index is stored, and clbKaigaiHassou_ItemCheck keeps at most one
        ' item checked. With nothing checked, neither the parameter nor the owner's combo changes.
        ' The stored number is a position, applied unchanged to the owner's cmbKaigaiHassou, so
        ' both controls need their entries in the same order.
        If clbKaigaiHassou.CheckedIndices.Count > 0 Then
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAKaigaiHassou = clbKaigaiHassou.CheckedIndices(0)
                SelvotroSyuppinFrm.cmbKaigaiHassou.SelectedIndex = Parameters.SelvotroFBAKaigaiHassou
            Else
                Parameters.SelvotroKaigaiHassou = clbKaigaiHassou.CheckedIndices(0)
                SelvotroSyuppinFrm.cmbKaigaiHassou.SelectedIndex = Parameters.SelvotroKaigaiHassou
            End If
        End If

        ' The SKU prefix choice is kept in dbEnvironment rather than Parameters, and Save is
        ' called at once to persist it.
        dbEnvironment.Environment.OSKUPrefix = CType(cmbSKU.SelectedItem, String)
        dbEnvironment.Environment.Save()

        ' The owner's isAutoTuika flag is set directly as well as persisted. The owner's
        ' setCommentTag, setCommentDic and setSKUPreDic then run after this form may have changed
        ' CommentDic, CommentHojoDic and SKUPreList.
        Parameters.isSelvotroAutoTuika = chkAutoTuika.Checked
        SelvotroSyuppinFrm.isAutoTuika = chkAutoTuika.Checked
        SelvotroSyuppinFrm.setCommentTag()
        SelvotroSyuppinFrm.setCommentDic()
        SelvotroSyuppinFrm.setSKUPreDic()
        If Not SelvotroSyuppinFrm.isFBA Then
            PutRemoteCategory(SelvotroSyuppinFrm.RemoteCategoryList)
        End If
        Parameters.isSelvotroZenkaku = chkZenkaku.Checked
        If sbSiireKingaku.Length > 0 Then
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAPointNum = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            Else
                Parameters.SelvotroPointNum = sbSiireKingaku.Remove(sbSiireKingaku.Length - 1, 1).ToString
            End If
        Else
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAPointNum = ""
            Else
                Parameters.SelvotroPointNum = ""
            End If
        End If
        ' With the Zenkaku option on, the owner's input box allows the IME but starts with it off.
        ' Otherwise ImeMode.Disable keeps the IME from being turned on in that box.
        If Parameters.isSelvotroZenkaku Then
            SelvotroSyuppinFrm.txtInput.ImeMode = System.Windows.Forms.ImeMode.Off
        Else
            SelvotroSyuppinFrm.txtInput.ImeMode = System.Windows.Forms.ImeMode.Disable
        End If

        Parameters.isQuatetiaCsv = chkQuatetiaCsv.Checked

        ' When nothing is selected, SelectedItem is Nothing. VB string comparison treats Nothing
        ' as equal to "", so in that case the owner's combo is cleared to index -1 instead of
        ' being given a missing item.
        Parameters.SelvotroShipGroup = cmbShipGroup.SelectedItem
        If Parameters.SelvotroShipGroup <> "" Then
            SelvotroSyuppinFrm.cmbShipGroup.SelectedItem = Parameters.SelvotroShipGroup
        Else
            SelvotroSyuppinFrm.cmbShipGroup.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Fills every control from Parameters, taking the FBA or own-shipping keys by the owner's
    ''' isFBA flag. It then hides the controls that are not used and adjusts the layout.
    ''' </summary>
    Private Sub frmSelvotroSyosaiSettei_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim cateText As String
        If SelvotroSyuppinFrm.isFBA Then
            cateText = Parameters.FBACategoryList
        Else
            cateText = Parameters.CategoryList
        End If
        ' Blank pieces are skipped, but non-blank ones keep any surrounding spaces. The same text
        ' goes into the field and into all three category controls, so later Remove calls find it
        ' in each.
        For Each itm In cateText.Split(",")
            If itm.Trim.Length > 0 Then
                CategoryList.Add(itm)
                lstCategory.Items.Add(itm)
                cmbCategory.Items.Add(itm)
                cmbHojoCategory.Items.Add(itm)
            End If
        Next
        ' Choosing index 0 raises the SelectedIndexChanged handlers. Those handlers fill the
        ' comment, SKU and supplementary text boxes for the first entry.
        If cmbCondition.Items.Count > 0 Then
            cmbCondition.SelectedIndex = 0
        End If
        If cmbCategory.Items.Count > 0 Then
            cmbCategory.SelectedIndex = 0
        End If
        If cmbHojoCategory.Items.Count > 0 Then
            cmbHojoCategory.SelectedIndex = 0
        End If

        ' indx counts only accepted entries, so it stays equal to the list-box index. For
        ' "500,#1000,x", 500 gets index 0, 1000 gets index 1 and is checked, and x is dropped as
        ' not numeric. An empty string yields no items, because IsNumeric("") is False.
        Dim indx As Integer = 0
        Dim taisyouItemText As String
        If SelvotroSyuppinFrm.isFBA Then
            taisyouItemText = Parameters.SelvotroFBASiireKingaku
        Else
            taisyouItemText = Parameters.SelvotroSiireKingaku
        End If
        For Each itm In taisyouItemText.Split(",")
            If IsNumeric(itm.Replace("#", "").Trim) Then
                clbSiireKingaku.Items.Add(itm.Replace("#", ""))
                If itm.Contains("#") Then
                    ' SetItemChecked raises clbSiireKingaku_ItemCheck, which clears earlier
                    ' checks. If the stored text marks several entries, as in "#500,#1000", only
                    ' the last one, 1000, stays checked. The other lists below behave the same
                    ' way.
                    clbSiireKingaku.SetItemChecked(indx, True)
                End If
                indx += 1
            End If
        Next
        indx = 0
        If SelvotroSyuppinFrm.isFBA Then
            ' In FBA mode the Haisouryou controls are hidden and the list stays empty. This is the
            ' case FormClosing relies on when it skips that value.
            clbHaisouryou.Visible = False
            txtHaisouryou.Visible = False
            btnHaisouSakujo.Visible = False
            btnHaisouHozon.Visible = False
        Else
            For Each itm In Parameters.SelvotroHaisouryou.Split(",")
                If IsNumeric(itm.Replace("#", "").Trim) Then
                    clbHaisouryou.Items.Add(itm.Replace("#", ""))
                    If itm.Contains("#") Then
                        clbHaisouryou.SetItemChecked(indx, True)
                    End If
                    indx += 1
                End If
            Next
        End If

        indx = 0
        If SelvotroSyuppinFrm.isFBA Then
            taisyouItemText = Parameters.SelvotroFBAKagenKakaku
        Else
            taisyouItemText = Parameters.SelvotroKagenKakaku
        End If
        For Each itm In taisyouItemText.Split(",")
            If IsNumeric(itm.Replace("#", "").Trim) Then
                clbKagenKakaku.Items.Add(itm.Replace("#", ""))
                If itm.Contains("#") Then
                    clbKagenKakaku.SetItemChecked(indx, True)
                End If
                indx += 1
            End If
        Next
        indx = 0
        If SelvotroSyuppinFrm.isFBA Then
            taisyouItemText = Parameters.SelvotroFBAJogenKakaku
        Else
            taisyouItemText = Parameters.SelvotroJogenKakaku
        End If
        For Each itm In taisyouItemText.Split(",")
            If IsNumeric(itm.Replace("#", "").Trim) Then
                clbJogenKakaku.Items.Add(itm.Replace("#", ""))
                If itm.Contains("#") Then
                    clbJogenKakaku.SetItemChecked(indx, True)
                End If
                indx += 1
            End If
        Next
        If SelvotroSyuppinFrm.isFBA Then
            ' The stored value is an item position, not text. Checking it goes through the same
            ' single-check handler as the lists above.
            clbKaigaiHassou.SetItemChecked(Parameters.SelvotroFBAKaigaiHassou, True)
        Else
            clbKaigaiHassou.SetItemChecked(Parameters.SelvotroKaigaiHassou, True)
        End If

        cmbSKU.SelectedItem = dbEnvironment.Environment.OSKUPrefix
        chkAutoTuika.Checked = Parameters.isSelvotroAutoTuika
        chkZenkaku.Checked = Parameters.isSelvotroZenkaku
        chkQuatetiaCsv.Checked = Parameters.isQuatetiaCsv

        ' The mail settings are shared by both modes and have no FBA variant.
        txtMailAddress.Text = Parameters.QuatetiaMailAddress
        txtMailPassword.Text = Parameters.QuatetiaMailPassword
        txtPopServer.Text = Parameters.QuatetiaPopServer
        txtPopPort.Text = Parameters.QuatetiaPopPort
        chkQuatetiaPopUseSsl.Checked = Parameters.QuatetiaPopUseSsl
        Me.Size = New Size(785, 510)

        ' These price-setting, logon, MWS and seller-ID controls are hidden in both modes.
        grpKakakusettei.Visible = False
        lblSinpin_midasi.Visible = False
        cmbSinpin_rate.Visible = False
        lblSinpinBai.Visible = False

        lblSaiyasune_midasi.Visible = False
        cmbSaiyasune_rate.Visible = False
        lblSaiyasneBai.Visible = False

        grbAMPLogon.Visible = False
        chkMWS.Visible = False
        btnMWSTest.Visible = False
        lblsallerID.Visible = False
        txtSellerID.Visible = False
        btnSellerIDTest.Visible = False
        ' Placed after the groups are hidden: Mono moves this bottom-anchored button up when the
        ' auto-sized window shrinks for them, and the tab pages would cover it.
        btnClose.Location = New Point(690, 446)
        ' The label shows which of the two key sets this window is editing.
        If SelvotroSyuppinFrm.isFBA Then
            lblFBAJikohassou.Text = "　FBA"
        Else
            lblFBAJikohassou.Text = "自己発送"
        End If
        lblFBAJikohassou.Visible = True

        ' Mono lays a button's text out 4 pixels in from each edge and leaves out a line that does
        ' not fit whole: the 16-pixel line of these 23-pixel buttons needs a pixel more above and below.
        Dim ctls As New List(Of Control)(Me.Controls.Cast(Of Control))
        ' This is a breadth-first walk of the whole control tree. Each visited control appends its
        ' children to the end of ctls, and the loop re-reads Count on every pass, so controls
        ' nested inside tab pages and group boxes are reached as well.
        Dim ci As Integer = 0
        Do While ci < ctls.Count
            ctls.AddRange(ctls(ci).Controls.Cast(Of Control))
            If TypeOf ctls(ci) Is Button Then ctls(ci).Padding = New Padding(-3, -1, -3, -1)
            ci += 1
        Loop
    End Sub

    ''' <summary>
    ''' The rejected characters are the separators of the stored strings: "," between entries, ":"
    ''' between key and value, "・" between category and condition in comment keys, "~" between
    ''' supplementary fields, and "#" as the checked marker.
    ''' </summary>
    Private Sub btnCategoryHozon_Click(sender As Object, e As EventArgs) Handles btnCategoryHozon.Click
        Try
            If txtCategory.Text.Contains(":") = True Or txtCategory.Text.Contains("~") = True Or txtCategory.Text.Contains("・") = True Or txtCategory.Text.Contains(",") = True Or txtCategory.Text.Contains("#") = True Then
                MsgBox("「:」「~」「・」「,」「#」は使えませんので、該当する文字を削除してください。", vbInformation, "確認メッセージ")
                Return
            End If
            ' A blank or duplicate name is ignored, yet the text box is still cleared and the
            ' saved message still appears.
            If txtCategory.Text.Trim.Length > 0 Then
                Dim catetext As String = txtCategory.Text.Trim
                If Not CategoryList.Contains(catetext) Then
                    CategoryList.Add(catetext)
                    lstCategory.Items.Add(catetext)
                    cmbCategory.Items.Add(catetext)
                    cmbHojoCategory.Items.Add(catetext)

                    ' The whole list is rewritten at once. Cutting the last comma needs no guard
                    ' here because a name was just added.
                    Dim sbCategory As New StringBuilder
                    For Each f1 In CategoryList
                        sbCategory.Append(f1 & ",")
                    Next
                    sbCategory.Remove(sbCategory.Length - 1, 1)
                    If SelvotroSyuppinFrm.isFBA Then
                        Parameters.FBACategoryList = sbCategory.ToString
                    Else
                        Parameters.CategoryList = sbCategory.ToString
                    End If

                End If
            End If
            txtCategory.Text = ""
            MsgBox("保存しました。", vbInformation, "確認メッセージ")
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Acts only when exactly one category is selected. Note that the Yes/No prompt appears before
    ''' that check is made.
    ''' </summary>
    Private Sub btnSakujo_Click(sender As Object, e As EventArgs) Handles btnSakujo.Click
        Try
            If MsgBoxResult.No = MsgBox("選択したカテゴリーを削除しますか", vbYesNo, "確認メッセージ") Then
                Return
            End If
            If lstCategory.SelectedItems.Count = 1 Then
                Dim catetext As String = lstCategory.SelectedItem
                ' Removing by text from the field and from all three controls keeps them aligned.
                ' List.Remove drops only the first equal entry.
                CategoryList.Remove(catetext)
                lstCategory.Items.Remove(catetext)
                cmbCategory.Items.Remove(catetext)
                cmbHojoCategory.Items.Remove(catetext)
                Dim sbCategory As New StringBuilder
                For Each f1 In CategoryList
                    sbCategory.Append(f1 & ",")
                Next
                ' Guarded because deleting the last category leaves the builder empty; the stored
                ' list then becomes "".
                If sbCategory.Length > 0 Then
                    sbCategory.Remove(sbCategory.Length - 1, 1)
                End If
                If SelvotroSyuppinFrm.isFBA Then
                    Parameters.FBACategoryList = sbCategory.ToString
                Else
                    Parameters.CategoryList = sbCategory.ToString
                End If
                txtCategory.Text = ""

                ' The category's supplementary comment is dropped, and the remaining entries are
                ' re-serialised as "key:value" pairs into the FBA or own-shipping key.
                SelvotroSyuppinFrm.CommentHojoDic.Remove(catetext)
                sbCategory = New StringBuilder
                For Each itm In SelvotroSyuppinFrm.CommentHojoDic
                    sbCategory.Append(itm.Key.Trim & ":" & itm.Value.Trim & ",")
                Next
                If sbCategory.Length > 0 Then
                    sbCategory.Remove(sbCategory.Length - 1, 1)
                End If
                If SelvotroSyuppinFrm.isFBA Then
                    Parameters.SelvotroFBAHojoComment = sbCategory.ToString.Trim
                Else
                    Parameters.SelvotroHojoComment = sbCategory.ToString.Trim
                End If
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    Private Sub btnHozon_Click(sender As Object, e As EventArgs) Handles btnHozon.Click
        Try
            If txtComment.Text.Contains(":") = True Or txtComment.Text.Contains("~") = True Or txtComment.Text.Contains("・") = True Or txtComment.Text.Contains(",") = True Or txtComment.Text.Contains("#") = True Then
                MsgBox("「:」「~」「・」「,」「#」は使えませんので、該当する文字を削除してください。", vbInformation, "確認メッセージ")
                Return
            End If
            If txtSKU.Text.Contains(":") = True Or txtSKU.Text.Contains("~") = True Or txtSKU.Text.Contains("・") = True Or txtSKU.Text.Contains(",") = True Or txtSKU.Text.Contains("#") = True Then
                MsgBox("「:」「~」「・」「,」「#」は使えませんので、該当する文字を削除してください。", vbInformation, "確認メッセージ")
                Return
            End If
            ' The key joins category and condition with "・", so category A with condition B gives
            ' "A・B". CommentDic, SKUPreList and cmbCategory_SelectedIndexChanged all use this same
            ' key. A missing selection throws here and lands in the Catch.
            Dim comment As String = cmbCategory.SelectedItem.ToString.Trim & "・" & cmbCondition.SelectedItem.ToString.Trim
            ' Line breaks are removed so that a comment cannot split the single-line stored
            ' string.
            Dim val As String = txtComment.Text.Trim.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
            Dim tempval As String
            ' TryGetValue decides between replacing and adding, so Add is never called for a key
            ' that already exists.
            If SelvotroSyuppinFrm.CommentDic.TryGetValue(comment, tempval) Then
                SelvotroSyuppinFrm.CommentDic(comment) = val
            Else
                SelvotroSyuppinFrm.CommentDic.Add(comment, val)
            End If
            SelvotroSyuppinFrm.SKUPreList(comment) = txtSKU.Text.Trim

            ' CommentDic is rewritten whole as "key:value," pairs with the last comma cut. No
            ' guard is needed because it holds at least the entry just stored.
            Dim sbComment As New StringBuilder
            For Each itm In SelvotroSyuppinFrm.CommentDic
                sbComment.Append(itm.Key.Trim & ":" & itm.Value.Trim & ",")
            Next
            sbComment.Remove(sbComment.Length - 1, 1)
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAComment = sbComment.ToString.Trim
            Else
                Parameters.SelvotroComment = sbComment.ToString.Trim
            End If
            ' Setting Length to 0 empties the builder so it can be reused for the SKU-prefix
            ' pairs, which are written in the same "key:value" form.
            sbComment.Length = 0
            For Each itm As String In SelvotroSyuppinFrm.SKUPreList.Keys
                sbComment.Append(itm.Trim & ":" & SelvotroSyuppinFrm.SKUPreList(itm).Trim & ",")
            Next
            sbComment.Remove(sbComment.Length - 1, 1)
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SKUprefixFBA = sbComment.ToString.Trim
            Else
                Parameters.SKUprefix = sbComment.ToString.Trim
            End If
            MsgBox("保存しました", vbInformation, "確認メッセージ")
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the comment for the chosen category and condition, removes the owner's tab for it,
    ''' blanks its SKU prefix, and rewrites both stored strings.
    ''' </summary>
    Private Sub btnCommentSakujo_Click(sender As Object, e As EventArgs) Handles btnCommentSakujo.Click
        Try
            If MsgBoxResult.No = MsgBox("このコメントを削除しますか", vbYesNo, "確認メッセージ") Then
                Return
            End If
            Dim comment As String = cmbCategory.SelectedItem.ToString.Trim & "・" & cmbCondition.SelectedItem.ToString.Trim
            Dim val As String = txtComment.Text.Trim.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "")
            Dim Tempval As String
            If SelvotroSyuppinFrm.CommentDic.TryGetValue(comment, Tempval) Then
                SelvotroSyuppinFrm.CommentDic.Remove(comment)
            End If

            ' The string indexer looks a tab page up by its Name, while the loop compares
            ' captions. The page is removed only when some tab's Text equals the key.
            Dim t As TabPage = SelvotroSyuppinFrm.tabComment.TabPages(comment)
            Dim B As Boolean = False
            For i = 0 To SelvotroSyuppinFrm.tabComment.TabPages.Count - 1
                If SelvotroSyuppinFrm.tabComment.TabPages(i).Text = comment Then B = True
            Next i
            If B Then SelvotroSyuppinFrm.tabComment.TabPages.Remove(t)

            Dim sbComment As New StringBuilder
            For Each itm In SelvotroSyuppinFrm.CommentDic
                sbComment.Append(itm.Key.Trim & ":" & itm.Value.Trim & ",")
            Next
            ' Guarded because removing the only comment leaves the builder empty, and the stored
            ' value then becomes "".
            If sbComment.Length > 0 Then
                sbComment.Remove(sbComment.Length - 1, 1)
            End If
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAComment = sbComment.ToString.Trim
            Else
                Parameters.SelvotroComment = sbComment.ToString.Trim
            End If
            txtComment.Text = ""
            txtSKU.Text = ""
            ' The SKU-prefix key is kept with an empty value rather than removed, so the stored
            ' string still lists it, as in "A・B:".
            SelvotroSyuppinFrm.SKUPreList(comment) = ""
            sbComment.Length = 0
            For Each itm As String In SelvotroSyuppinFrm.SKUPreList.Keys
                sbComment.Append(itm.Trim & ":" & SelvotroSyuppinFrm.SKUPreList(itm).Trim & ",")
            Next
            sbComment.Remove(sbComment.Length - 1, 1)
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SKUprefixFBA = sbComment.ToString.Trim
            Else
                Parameters.SKUprefix = sbComment.ToString.Trim
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Handles both combos, so changing either one reloads the comment and SKU prefix for the
    ''' current pair. TryGetValue leaves val as Nothing when no comment exists, and the text box
    ''' then shows empty.
    ''' </summary>
    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged, cmbCondition.SelectedIndexChanged
        Try
            Dim cate As String
            If cmbCategory.SelectedItem IsNot Nothing Then
                cate = cmbCategory.SelectedItem.ToString.Trim
            End If
            Dim Cond As String
            If cmbCategory.SelectedItem IsNot Nothing Then
                Cond = cmbCondition.SelectedItem.ToString.Trim
            End If
            Dim val As String
            SelvotroSyuppinFrm.CommentDic.TryGetValue(cate & "・" & Cond, val)
            txtComment.Text = val

            txtSKU.Text = SelvotroSyuppinFrm.SKUPreList(cate & "・" & Cond)
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Stores five fields for the selected supplementary category as one "~"-joined value. For
    ''' example, a, b, empty, d and e give "a~b~~d~e", saved as "category:a~b~~d~e".
    ''' </summary>
    Private Sub btnHojoComment_Click(sender As Object, e As EventArgs) Handles btnHojoComment.Click
        Try
            ' The fields are joined here only so the reserved characters can be checked in one
            ' pass.
            Dim val1 As String = txtF1.Text.Trim & txtF2.Text.Trim & txtF3.Text.Trim & txtF4.Text.Trim & txtF5.Text.Trim
            If val1.Contains(":") = True Or val1.Contains("~") = True Or val1.Contains("・") = True Or val1.Contains(",") = True Or val1.Contains("#") = True Then
                MsgBox("「:」「~」「・」「,」「#」は使えませんので、該当する文字を削除してください。", vbInformation, "確認メッセージ")
                Return
            End If
            Dim comment As String = cmbHojoCategory.SelectedItem.ToString.Trim
            Dim val As String = txtF1.Text.Trim & "~" & txtF2.Text.Trim & "~" & txtF3.Text.Trim & "~" & txtF4.Text.Trim & "~" & txtF5.Text.Trim
            Dim tempval As String
            If SelvotroSyuppinFrm.CommentHojoDic.TryGetValue(comment, tempval) Then
                SelvotroSyuppinFrm.CommentHojoDic(comment) = val
            Else
                SelvotroSyuppinFrm.CommentHojoDic.Add(comment, val)
            End If
            Dim sbComment As New StringBuilder
            For Each itm In SelvotroSyuppinFrm.CommentHojoDic
                sbComment.Append(itm.Key.Trim & ":" & itm.Value.Trim & ",")
            Next
            ' Cutting the last comma is safe because the dictionary holds at least the entry just
            ' stored.
            sbComment.Remove(sbComment.Length - 1, 1)
            If SelvotroSyuppinFrm.isFBA Then
                Parameters.SelvotroFBAHojoComment = sbComment.ToString.Trim
            Else
                Parameters.SelvotroHojoComment = sbComment.ToString.Trim
            End If
            MsgBox("保存しました。", vbInformation, "確認メッセージ")
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Reverses btnHojoComment_Click. "a~b~~d~e" splits into five parts and fills the boxes, while
    ''' a missing key or a value with fewer parts clears all five.
    ''' </summary>
    Private Sub cmbHojoCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbHojoCategory.SelectedIndexChanged
        Dim cate As String
        If cmbHojoCategory.SelectedItem IsNot Nothing Then
            cate = cmbHojoCategory.SelectedItem.ToString.Trim
        End If
        Dim val As String
        SelvotroSyuppinFrm.CommentHojoDic.TryGetValue(cate, val)
        If val IsNot Nothing Then
            ' Split gives one more part than there are "~" characters, so more than 4 parts means
            ' at least four separators. Any parts beyond the fifth are ignored.
            If val.Split("~").Length > 4 Then
                txtF1.Text = val.Split("~")(0).Trim
                txtF2.Text = val.Split("~")(1).Trim
                txtF3.Text = val.Split("~")(2).Trim
                txtF4.Text = val.Split("~")(3).Trim
                txtF5.Text = val.Split("~")(4).Trim
            Else
                txtF1.Text = ""
                txtF2.Text = ""
                txtF3.Text = ""
                txtF4.Text = ""
                txtF5.Text = ""
            End If
        Else
            txtF1.Text = ""
            txtF2.Text = ""
            txtF3.Text = ""
            txtF4.Text = ""
            txtF5.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Only adds the number to the list box; nothing reaches Parameters until FormClosing.
    ''' Duplicates are accepted, and the Finally clears the text box after both success and
    ''' rejection.
    ''' </summary>
    Private Sub btnSiireHozon_Click(sender As Object, e As EventArgs) Handles btnSiireHozon.Click
        Try
            If IsNumeric(txtSiireKingaku.Text.Trim) Then
                clbSiireKingaku.Items.Add(txtSiireKingaku.Text.Trim)
                MsgBox("保存しました。", vbInformation, "確認メッセージ")
            Else
                MsgBox("数字のみ入力してください。", vbInformation, "確認メッセージ")
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        Finally
            txtSiireKingaku.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Items.Remove is given the selected text, so when values are duplicated, the first equal item
    ''' is the one removed.
    ''' </summary>
    Private Sub btnSiireSakujo_Click(sender As Object, e As EventArgs) Handles btnSiireSakujo.Click
        Try
            If clbSiireKingaku.SelectedItems.Count = 0 Then
                MsgBox("削除する仕入れ金額を選択してください", vbInformation, "確認メッセージ")
                Return
            End If
            If MsgBoxResult.No = MsgBox("この仕入金額を削除しますか", vbYesNo, "確認メッセージ") Then
                Return
            End If

            If clbSiireKingaku.SelectedItems.Count > 0 Then
                clbSiireKingaku.Items.Remove(clbSiireKingaku.SelectedItems(0))
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps at most one item checked. ItemCheck fires before the state changes, so CheckedIndices
    ''' does not yet include the item being checked, and every other checked item is cleared. Those
    ''' nested SetItemChecked calls raise this handler again with NewValue Unchecked, which the
    ''' outer If ignores.
    ''' </summary>
    Private Sub clbSiireKingaku_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbSiireKingaku.ItemCheck
        Try
            If e.NewValue = CheckState.Checked Then
                If e.CurrentValue = CheckState.Unchecked Then
                    For Each Selected As Integer In clbSiireKingaku.CheckedIndices
                        clbSiireKingaku.SetItemChecked(Selected, False)
                    Next
                End If
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    Private Sub btnHaisouHozon_Click(sender As Object, e As EventArgs) Handles btnHaisouHozon.Click
        Try
            If IsNumeric(txtHaisouryou.Text.Trim) Then
                clbHaisouryou.Items.Add(txtHaisouryou.Text.Trim)
                MsgBox("保存しました。", vbInformation, "確認メッセージ")
            Else
                MsgBox("数字のみ入力してください。", vbInformation, "確認メッセージ")
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        Finally
            txtHaisouryou.Text = ""
        End Try
    End Sub

    Private Sub btnHaisouSakujo_Click(sender As Object, e As EventArgs) Handles btnHaisouSakujo.Click
        Try
            If clbHaisouryou.SelectedItems.Count = 0 Then
                MsgBox("削除する配送料を選択してください", vbInformation, "確認メッセージ")
                Return
            End If
            If MsgBoxResult.No = MsgBox("この配送料を削除しますか", vbYesNo, "確認メッセージ") Then
                Return
            End If

            If clbHaisouryou.SelectedItems.Count > 0 Then
                clbHaisouryou.Items.Remove(clbHaisouryou.SelectedItems(0))
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same single-check rule as clbSiireKingaku_ItemCheck, applied to the Haisouryou list.
    ''' </summary>
    Private Sub clbHaisouryou_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbHaisouryou.ItemCheck
        Try
            If e.NewValue = CheckState.Checked Then
                If e.CurrentValue = CheckState.Unchecked Then
                    For Each Selected As Integer In clbHaisouryou.CheckedIndices
                        clbHaisouryou.SetItemChecked(Selected, False)
                    Next
                End If
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The same single-check rule applies here. It matters most for this list, because FormClosing
    ''' stores only CheckedIndices(0) as the chosen position.
    ''' </summary>
    Private Sub clbKaigaiHassou_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbKaigaiHassou.ItemCheck
        Try
            If e.NewValue = CheckState.Checked Then
                If e.CurrentValue = CheckState.Unchecked Then
                    For Each Selected As Integer In clbKaigaiHassou.CheckedIndices
                        clbKaigaiHassou.SetItemChecked(Selected, False)
                    Next
                End If
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnSiireHozon_Click for the KagenKakaku list: the value is persisted only on close,
    ''' and the text box is always cleared.
    ''' </summary>
    Private Sub btnKagenHozon_Click(sender As Object, e As EventArgs) Handles btnKagenHozon.Click
        Try
            If IsNumeric(txtKagen.Text.Trim) Then
                clbKagenKakaku.Items.Add(txtKagen.Text.Trim)
                MsgBox("保存しました。", vbInformation, "確認メッセージ")
            Else
                MsgBox("数字のみ入力してください。", vbInformation, "確認メッセージ")
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        Finally
            txtKagen.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnSiireSakujo_Click for the KagenKakaku list.
    ''' </summary>
    Private Sub btnKagenSakujo_Click(sender As Object, e As EventArgs) Handles btnKagenSakujo.Click
        Try
            If clbKagenKakaku.SelectedItems.Count = 0 Then
                MsgBox("削除する下限価格を選択してください", vbInformation, "確認メッセージ")
                Return
            End If
            If MsgBoxResult.No = MsgBox("この下限価格を削除しますか", vbYesNo, "確認メッセージ") Then
                Return
            End If

            If clbKagenKakaku.SelectedItems.Count > 0 Then
                clbKagenKakaku.Items.Remove(clbKagenKakaku.SelectedItems(0))
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Single-check rule for the KagenKakaku list.
    ''' </summary>
    Private Sub clbKagenKakaku_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbKagenKakaku.ItemCheck
        Try
            If e.NewValue = CheckState.Checked Then
                If e.CurrentValue = CheckState.Unchecked Then
                    For Each Selected As Integer In clbKagenKakaku.CheckedIndices
                        clbKagenKakaku.SetItemChecked(Selected, False)
                    Next
                End If
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnSiireHozon_Click for the JogenKakaku list.
    ''' </summary>
    Private Sub btnJogenHozon_Click(sender As Object, e As EventArgs) Handles btnJogenHozon.Click
        Try
            If IsNumeric(txtJogen.Text.Trim) Then
                clbJogenKakaku.Items.Add(txtJogen.Text.Trim)
                MsgBox("保存しました。", vbInformation, "確認メッセージ")
            Else
                MsgBox("数字のみ入力してください。", vbInformation, "確認メッセージ")
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        Finally
            txtJogen.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnSiireSakujo_Click for the JogenKakaku list.
    ''' </summary>
    Private Sub btnJogenSakujo_Click(sender As Object, e As EventArgs) Handles btnJogenSakujo.Click
        Try
            If clbJogenKakaku.SelectedItems.Count = 0 Then
                MsgBox("削除する上限価格を選択してください", vbInformation, "確認メッセージ")
                Return
            End If
            If MsgBoxResult.No = MsgBox("この上限価格を削除しますか", vbYesNo, "確認メッセージ") Then
                Return
            End If

            If clbJogenKakaku.SelectedItems.Count > 0 Then
                clbJogenKakaku.Items.Remove(clbJogenKakaku.SelectedItems(0))
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Single-check rule for the JogenKakaku list.
    ''' </summary>
    Private Sub clbJogenKakakuu_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles clbJogenKakaku.ItemCheck
        Try
            If e.NewValue = CheckState.Checked Then
                If e.CurrentValue = CheckState.Unchecked Then
                    For Each Selected As Integer In clbJogenKakaku.CheckedIndices
                        clbJogenKakaku.SetItemChecked(Selected, False)
                    Next
                End If
            End If
        Catch oExcept As Exception
            ErrorLog(oExcept.ToString, False)
            MsgBox(oExcept.ToString)
        End Try
    End Sub

    Private Sub cmbSinpin_rate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSinpin_rate.Leave
    End Sub


    Private Sub cmbSaiyasune_rate_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSaiyasune_rate.Leave

    End Sub

    Private Sub btnSellerIDTest_Click(sender As Object, e As EventArgs) Handles btnSellerIDTest.Click
        Try
            ' The address is a fixed query followed by the trimmed seller ID. Process.Start passes
            ' it to the system's default handler.
            System.Diagnostics.Process.Start("http://www.amazon.co.jp/gp/aag/main?ie=UTF8&sshmPath=at-a-glance&isAmazonFulfilled=&marketplaceID=A1VC38T7YXB528&isCBA=&orderID=&asin=&seller=" & txtSellerID.Text.Trim)

        Catch oExcept As Exception
            MsgBox(oExcept.ToString)
            ErrorLog(oExcept.ToString, False)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private poptestcount As Integer
    Private Sub btnMWSTest_Click(sender As Object, e As EventArgs) Handles btnMWSTest.Click
        Try
            ' Success is judged only by whether the response body contains the
            ' <GetReportCountResult> element. On success, both the check box and Parameters.isMWS
            ' are set.
            Dim AMSResult As String = GoodsInfo.GetMWSResponseBody(7, "", False, Nothing, "")
            If AMSResult.Contains("<GetReportCountResult>") Then
                MsgBox("MWS接続テストに成功しました。", MsgBoxStyle.Information, "確認メッセージ")
                ' Setting Checked in code does not raise Click, so chkMWS_CheckedChanged does not
                ' undo this.
                chkMWS.Checked = True
                Parameters.isMWS = True
            Else
                MsgBox("MWS接続テストに失敗しました。", MsgBoxStyle.Information, "確認メッセージ")
            End If

        Catch oExcept As Exception
            MsgBox(oExcept.ToString)
            ErrorLog(oExcept.ToString, False)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to Click, not CheckedChanged. A tick made by the user is reverted at once with a
    ''' prompt to run the test, so only btnMWSTest_Click can leave the box ticked. Unticking passes
    ''' through unchanged.
    ''' </summary>
    Private Sub chkMWS_CheckedChanged(sender As Object, e As EventArgs) Handles chkMWS.Click

        Try
            If chkMWS.Checked Then
                MsgBox("MWS接続テストを実行してください。", MsgBoxStyle.Information, "確認メッセージ")
                chkMWS.Checked = False
            End If
        Catch oExcept As Exception
            MsgBox(oExcept.ToString)
            ErrorLog(oExcept.ToString, False)
        End Try
    End Sub


    ''' <summary>
    ''' Address, password, server and SSL flag are stored before the port is checked. A non-numeric
    ''' port therefore still leaves those four saved, with only the port unchanged. Errors here show
    ''' only the message and are not logged.
    ''' </summary>
    Private Sub btnMailHozon_Click(sender As Object, e As EventArgs) Handles btnMailHozon.Click
        Try
            Parameters.QuatetiaMailAddress = txtMailAddress.Text.Trim
            Parameters.QuatetiaMailPassword = txtMailPassword.Text.Trim
            Parameters.QuatetiaPopServer = txtPopServer.Text.Trim
            Parameters.QuatetiaPopUseSsl = chkQuatetiaPopUseSsl.Checked
            If IsNumeric(txtPopPort.Text.Trim) Then
                Parameters.QuatetiaPopPort = CInt(txtPopPort.Text.Trim)
            Else
                MsgBox("ポート番号が数字以外なので、保存されませんでした。", MsgBoxStyle.OkOnly, "確認メッセージ")
                Return
            End If
            MsgBox("メール設定が保存されました。", MsgBoxStyle.OkOnly, "確認メッセージ")
        Catch oExcept As Exception
            MsgBox(oExcept.Message)
        End Try
    End Sub

    Private Sub btnMailTest_Click(sender As Object, e As EventArgs) Handles btnMailTest.Click
        Dim MailAddress As String = Parameters.QuatetiaMailAddress
        Dim MailPassword As String = Parameters.QuatetiaMailPassword

        ' The test uses the saved Parameters values, so the boxes must match them exactly; OrElse
        ' stops before CInt when the port is not numeric. Saving trims the text while this
        ' compares the raw boxes, so a box with leading or trailing spaces fails here until they
        ' are removed.
        If MailAddress <> txtMailAddress.Text OrElse MailPassword <> txtMailPassword.Text OrElse Parameters.QuatetiaPopServer <> txtPopServer.Text OrElse Not IsNumeric(txtPopPort.Text) OrElse Parameters.QuatetiaPopPort <> CInt(txtPopPort.Text) Then
            MsgBox("入力された内容が保存されていません。" & vbCrLf & "保存してからテストをしてください。", , "確認メッセージ")
            Exit Sub
        End If

        ' Empty boxes are refused only after the match check. An empty saved setting therefore
        ' passes the first check and stops here.
        If txtMailAddress.Text = "" OrElse txtMailPassword.Text = "" OrElse txtPopServer.Text = "" OrElse txtPopPort.Text = "" Then
            MsgBox("メール設定ができていません。" & vbCrLf & "設定後にテストをしてください。", , "確認メッセージ")
            Exit Sub
        End If

        If (vbCancel = MsgBox("メール受信テストを開始しますか", vbOKCancel, "確認メッセージ")) Then
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            ' The block body is empty. Success means that creating and disposing the receiver
            ' raised no exception.
            Using mail As New Pop3MailReceiving(Parameters.QuatetiaPopServer, Parameters.QuatetiaPopPort, MailAddress, MailPassword, Parameters.QuatetiaPopUseSsl)
            End Using
            MsgBox("テストは、成功しました。", , "確認メッセージ")

        Catch ex As Exception
            If ex.Message Is Nothing Then
                MsgBox("捕捉")
            End If

            ' Like uses "*" to match any run of characters, so each pattern matches a message that
            ' contains its text. The two connection-failure patterns and the fallback both show
            ' the help prompt and the full exception. Only a message containing the host pattern
            ' gets the short server-address message.
            If ex.Message Like "*接続できませんでした。*" Or ex.Message Like "*接続は失敗しました。*" Then
                UtilSymeren.MsgAndHelp(ex.ToString)
                MsgBox(ex.ToString)
            ElseIf ex.Message Like "*ホスト*" Then
                MsgBox("サーバーに接続できませんでした。POPサーバーのアドレスをご確認ください。")
            Else
                UtilSymeren.MsgAndHelp(ex.ToString)
                MsgBox(ex.ToString)
            End If
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
End Class
End Namespace
