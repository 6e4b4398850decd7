' Sets up the shipping-entry form on load and fills it with any carried-over item rows when it is
' first shown. Load restores the saved window bounds and switches the layout between FBA and
' self-shipping through isFBA. It fills empty settings with defaults, letting each FBA setting
' fall back to its self-shipping value. It then builds the comment dictionaries and fills the
' combo boxes from comma- or tab-separated setting strings. Shown parses the rows in
' Parameters.SelvotroSGIs into the shared BindingSource, colours the grid rows by their fetch
' state and clears that setting afterward.
Namespace Symeren
Partial Public Class frmSelvotroSyuppin
    Inherits System.Windows.Forms.Form

    Friend CommentDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' Maps a category name to its supplementary comment text, parsed in Load from "category:text"
    ''' pairs.
    ''' </summary>
    Friend CommentHojoDic As New Dictionary(Of String, String)
    ''' <summary>
    ''' The -1 in each of these default-index fields means no default has been recorded yet.
    ''' </summary>
    Private SiireDefaultIndex As Integer = -1
    Private HaisouryouDefaultIndex As Integer = -1
    Private MaxComment As Integer = 666
    Private KagenDefaultIndex As Integer = -1
    Private JogenDefaultIndex As Integer = -1
    ''' <summary>
    ''' Bound to dgvInputData in Load; Shown adds a SyuppinGoodsInfo for each parsed row.
    ''' </summary>
    Private datasource As New BindingSource
    Friend SKUPreList As New Hashtable

    ''' <summary>
    ''' Fills the lower-price combo from a comma-separated list, choosing the FBA or self-shipping
    ''' list by isFBA. A "#" marks the default entry. For example, "100,#300,abc,500" gives the
    ''' items 100, 300 and 500, selects index 1 and sets defKagen to "300".
    ''' </summary>
    Public Sub setKagenKakaku()
        Me.cmbKagen.Items.Clear()
        Dim index As Integer
        Dim defFlg As Boolean
        Dim siirekingaku As String
        If isFBA Then
            siirekingaku = Parameters.SelvotroFBAKagenKakaku
        Else
            siirekingaku = Parameters.SelvotroKagenKakaku
        End If
        ' Entries that are not numeric once "#" is removed are skipped and do not advance index.
        ' This keeps KagenDefaultIndex aligned with the entry's position in the combo. If several
        ' entries carry "#", the last one wins.
        For Each kingaku As String In siirekingaku.Split(",")
            If IsNumeric(kingaku.Replace("#", "")) Then
                Me.cmbKagen.Items.Add(kingaku.Replace("#", ""))
                'デフォルト値のインデックス番号を記録する
                If kingaku.Contains("#") Then
                    KagenDefaultIndex = index
                    defKagen = kingaku.Replace("#", "")
                    defFlg = True
                End If
                index += 1
            End If

        Next

        ' defFlg is local, so a KagenDefaultIndex left over from an earlier call is only used when
        ' this pass marked a default.
        If defFlg Then
            Me.cmbKagen.SelectedIndex = KagenDefaultIndex
        Else
            Me.cmbKagen.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' Mirrors setKagenKakaku for the upper-price combo, recording its default in JogenDefaultIndex
    ''' and defJogen.
    ''' </summary>
    Public Sub setJogenKakaku()
        Me.cmbJogen.Items.Clear()
        Dim index As Integer
        Dim defFlg As Boolean
        Dim siirekingaku As String
        If isFBA Then
            siirekingaku = Parameters.SelvotroFBAJogenKakaku
        Else
            siirekingaku = Parameters.SelvotroJogenKakaku
        End If
        For Each kingaku As String In siirekingaku.Split(",")
            If IsNumeric(kingaku.Replace("#", "")) Then
                Me.cmbJogen.Items.Add(kingaku.Replace("#", ""))
                'デフォルト値のインデックス番号を記録する
                If kingaku.Contains("#") Then
                    JogenDefaultIndex = index
                    defJogen = kingaku.Replace("#", "")
                    defFlg = True

                End If
                index += 1
            End If

        Next

        If defFlg Then
            Me.cmbJogen.SelectedIndex = JogenDefaultIndex
        Else
            Me.cmbJogen.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Stores the main form in MainFrm so the form can refer back to it.
    ''' </summary>
    Sub New(ByVal _MainFrm As frmMain)
        Me.InitializeComponent()
        MainFrm = _MainFrm
    End Sub
    Sub New()
        Me.InitializeComponent()
    End Sub

    '** 初期処理 **
#Region "Load処理"

    ''' <summary>
    ''' isFBA is read here with whatever value it holds when the form loads. Shown may reassign it
    ''' later from the carried-over rows, after these combos and labels are already set.
    ''' </summary>
    Private Sub frmSelvotroSyuppin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        StartInit()
        'フォームの位置を再生

        Dim ptSt() As String = Parameters.SelvotroBounds.Split(",")
        ' Bounds are applied only when there are at least four numeric parts, in the order x, y,
        ' width and height. Otherwise the designer's position is kept.
        If ptSt.Length > 3 AndAlso IsNumeric(ptSt(0)) AndAlso IsNumeric(ptSt(1)) AndAlso IsNumeric(ptSt(2)) AndAlso IsNumeric(ptSt(3)) Then
            Me.SetBounds(CInt(ptSt(0)), CInt(ptSt(1)), CInt(ptSt(2)), CInt(ptSt(3)))
        End If


        If isFBA Then
            Me.Text = "疾風出品（ＦＢＡ）"
            Me.lblFBAJikohassou.Text = "ＦＢＡ　　　　　"
            cmbHaisou.Enabled = False
            cmbHaisou.Visible = False
            lblHaisou.Visible = False
            Me.Label8.Visible = False
            Me.numSuryo.Visible = False
        Else
            Me.Text = "疾風出品（自己発送）"
            Me.lblFBAJikohassou.Text = "自己発送　　　　　"
            cmbHaisou.Visible = True
            cmbHaisou.Enabled = True
            Me.lblHaisou.Visible = True
        End If

        '小口出品用のコメント項目が空の場合、デフォルト値を用意する.
        If Parameters.SelvotroComment = "" Then
            Parameters.SelvotroComment = "本・Ｕ非:比較的使用感も少なく、概ねキレイな状態です。,本・Ｕ良:表紙に少しキズが見られますが、特に大きな損傷や汚れなどなく概ね良好です。,本・Ｕ可:数ページ書込み、マーカー引き見られますが、読むのに支障はない程度と判断されます。,ＣＤ・新品:新品未開封です。,ＣＤ・Ｕほ:新品未開封です。,ＣＤ・Ｕ非:ライナー、盤面ともにあまり使用感を感じない、非常にキレイな状態です。,ＣＤ・Ｕ良:ライナー良好、盤面少しキズ見られますが、再生問題なく概ね良好です。,ＣＤ・Ｕ可:ライナーに使用感、盤面傷が多いですが、再生には問題ありません。,ＤＶＤ・新品:新品未開封です。,ＤＶＤ・Ｕほ:新品未開封です。,ＤＶＤ・Ｕ非:ケース及び盤面ともに比較的キレイな状態です。,ＤＶＤ・Ｕ良:盤面に少しキズが見られますが、再生問題なく概ね良好です。,ＤＶＤ・Ｕ可:ケースに少し使用感、盤面にキズ見られますが再生には問題ありません。"
        End If

        '小口出品用の補正用コメント項目が空の場合、デフォルト値を用意する.
        If Parameters.SelvotroHojoComment = "" Then
            Parameters.SelvotroHojoComment = "本:帯あり。~初版。~書込み数ページ。~~,ＣＤ:帯あり。~初回限定盤。~ケース交換済み。~~,ＤＶＤ:帯あり。~初回限定盤。~ケース交換済み。~~"
        End If

        '小口出品用のカテゴリー項目が空の場合、デフォルト値を用意する.
        If Parameters.CategoryList = "" Then
            Parameters.CategoryList = "本,ＣＤ,ＤＶＤ"
        End If

        '小口出品用のコメント項目が空の場合、デフォルト値を用意する.
        If Parameters.SelvotroFBAComment = "" Then
            ' Each empty FBA setting falls back to its self-shipping counterpart, so these copies
            ' must come after the self-shipping defaults above.
            Parameters.SelvotroFBAComment = Parameters.SelvotroComment
        End If

        '小口出品用の補正用コメント項目が空の場合、デフォルト値を用意する.
        If Parameters.SelvotroFBAHojoComment = "" Then
            Parameters.SelvotroFBAHojoComment = Parameters.SelvotroHojoComment
        End If

        '小口出品用のカテゴリー項目が空の場合、デフォルト値を用意する.
        If Parameters.FBACategoryList = "" Then
            Parameters.FBACategoryList = Parameters.CategoryList
        End If

        ' The copy happens only when the self-shipping value is non-empty, or non-zero for
        ' KaigaiHassou, so an empty value is never copied over.
        If Parameters.SelvotroFBAJogenKakaku = "" AndAlso Not Parameters.SelvotroJogenKakaku = "" Then
            Parameters.SelvotroFBAJogenKakaku = Parameters.SelvotroJogenKakaku
        End If
        If Parameters.SelvotroFBAKagenKakaku = "" AndAlso Not Parameters.SelvotroKagenKakaku = "" Then
            Parameters.SelvotroFBAKagenKakaku = Parameters.SelvotroKagenKakaku
        End If
        If Parameters.SelvotroFBAKaigaiHassou = 0 AndAlso Not Parameters.SelvotroKaigaiHassou = 0 Then
            Parameters.SelvotroFBAKaigaiHassou = Parameters.SelvotroKaigaiHassou
        End If
        If Parameters.SelvotroFBASiireKingaku = "" AndAlso Not Parameters.SelvotroSiireKingaku = "" Then
            Parameters.SelvotroFBASiireKingaku = Parameters.SelvotroSiireKingaku
        End If
        'コメント用ディクショナリーを作成する
        setCommentDic()
        '補正用ディクショナリーを作成する.
        Dim HojoComment As String
        If isFBA Then
            HojoComment = Parameters.SelvotroFBAHojoComment
        Else
            HojoComment = Parameters.SelvotroHojoComment
        End If

        ' Entries without ":" are ignored. Split(":")(1) keeps only the text between the first and
        ' second colon. Within that text, "~" separates the individual snippets.
        For Each ComRow As String In HojoComment.Split(",")
            If ComRow.Contains(":") Then
                CommentHojoDic.Add(ComRow.Split(":")(0).Trim, ComRow.Split(":")(1).Trim)
            End If
        Next

        '小口自動追加フラグ=Parametersの小口自動追加をセットする.
        Me.isAutoTuika = Parameters.isSelvotroAutoTuika

        '文字入力モードをセットする.
        If Parameters.isSelvotroZenkaku Then
            Me.txtInput.ImeMode = ImeMode.Off
        Else
            Me.txtInput.ImeMode = ImeMode.Disable
        End If

        dgvInputData.AutoGenerateColumns = True
        dgvInputData.DataSource = datasource
        'カテゴリーをセットする.
        setCategory()
        '仕入れ金額をセットする.
        setSiireKingaku()
        '発送量をセットする.
        setHaisouryou()
        '下限価格をセットする.
        setKagenKakaku()
        '上限価格をセットする.
        setJogenKakaku()
        Dim strCategorys() As String
        If isFBA Then
            strCategorys = Parameters.FBACategoryList.Split(",")
        Else
            strCategorys = Parameters.CategoryList.Split(",")
        End If
        cmbGene.Items.Add(" ")
        For Each CatName As String In strCategorys
            ' Blank names, such as those left by a trailing comma, are not added.
            If CatName.Trim.Length > 0 Then
                cmbGene.Items.Add(CatName)
            End If

        Next

        cmbGene.SelectedItem = " "

        BtnMailAllR.Visible = False

        '出荷グループコンボボックスを作成する
        Dim sts As String = Parameters.ShipGroup
        Dim shipChk As Boolean
        Me.cmbShipGroup.Items.Clear()
        ' Ship groups are tab-separated, and the combo is enabled only when at least one non-empty
        ' group was found.
        For Each st As String In sts.Split(vbTab)
            If Not st = "" Then
                Me.cmbShipGroup.Items.Add(st)
                shipChk = True
            End If
        Next
        If shipChk = True Then
            Me.cmbShipGroup.Enabled = True
        Else
            Me.cmbShipGroup.Enabled = False
        End If

        setSKUPreDic()

        '画面項目を初期化する
        init()
        dgvInputData.ContextMenuStrip = ContextMenuStrip1
        tabComment.ContextMenuStrip = ContextMenuStrip2
        TabPage1.BackColor = SystemColors.GradientInactiveCaption
        TabPage2.BackColor = SystemColors.GradientInactiveCaption
        TabPage3.BackColor = SystemColors.GradientInactiveCaption
    End Sub


    Private Sub frmSelvotroSyuppin_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Try
            ' Rows are loaded only when UtilSymeren.RemoteProgram does not contain "EXHIBIT".
            If Not (UtilSymeren.RemoteProgram).Contains("EXHIBIT") Then


                If Not Parameters.SelvotroSGIs.Trim.Length = 0 Then
                    'ヘッダー行は除く
                    '商品情報行を改行ごとに配列に入れる.
                    If Parameters.SelvotroSGIs.Split(vbCrLf)(0).Trim = "FBA" Then
                        isFBA = True
                    Else
                        isFBA = False
                    End If
                    For Each drow As String In Parameters.SelvotroSGIs.Split(vbCrLf)
                        ' Only lines with more than 35 tab-separated fields become items, so the
                        ' header line and short or blank lines are skipped.
                        If drow.Split(vbTab).Length > 35 Then
                            'SyuppinGoodsInfoオブジェクトを作成し、Datasourceに追加する
                            Dim sgi As SyuppinGoodsInfo = New SyuppinGoodsInfo(isFBA, drow)
                            Me.datasource.Add(sgi)
                        End If
                    Next
                    '画面ヘッダ文字列をセットする.
                    setHeader()
                    ' init runs again after the rows are added, so the screen fields are reset
                    ' with the grid already filled.
                    init()
                    Dim dr As DataGridViewRow
                    '複数商品出品した行に色をつける
                    For Each dr In dgvInputData.Rows
                        If dr.Cells("入力").Value IsNot Nothing Then

                            ' datasource.List(dr.Index) assumes the grid rows are in the same
                            ' order as the BindingSource items.
                            Dim sgi As SyuppinGoodsInfo = datasource.List(dr.Index)
                            ' Red marks rows whose data was fetched but whose ASIN was not. Among
                            ' multi-listing rows, orange marks a missing or blank price and yellow
                            ' marks the rest.
                            If sgi.isDataGet AndAlso Not sgi.isGetASIN Then
                                '商品データはとってきたがASIN情報未取得の場合赤表示
                                dr.DefaultCellStyle.BackColor = Color.Red
                            ElseIf sgi.isMulti Then
                                '複数出品の場合黄色表示

                                If sgi.価格 Is Nothing OrElse sgi.価格.Trim.Length = 0 Then
                                    dr.DefaultCellStyle.BackColor = Color.Orange
                                Else
                                    dr.DefaultCellStyle.BackColor = Color.Yellow
                                End If

                            End If
                        End If
                    Next
                    'ラストレコードを選択状態にする
                    dgvInputData.Rows(dgvInputData.Rows.Count - 1).Selected = True

                    txtInput.Focus()

                    tabComment.SelectedIndex = NowTabIndex
                End If
                ' Clearing the setting keeps a later opening of the form from loading the same
                ' rows again. This happens only in the non-EXHIBIT branch.
                Parameters.SelvotroSGIs = ""
            End If

        Catch ex As Exception
            ' Every exception is logged. A message box is shown only when RemoteOrderCommand is
            ' not "EXHIBIT".
            UtilSymeren.ErrorLog(ex.ToString, False)
            If RemoteOrderCommand <> "EXHIBIT" Then
                MsgBox(ex.ToString)

            End If
        End Try
        ' The input box gets focus whether or not loading succeeded.
        txtInput.Focus()

    End Sub


#End Region
    ''' <summary>
    ''' Passes the Shown event on to ReadRemoteCommand with the same sender and arguments.
    ''' </summary>
    Private Sub frmPriceChg_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' This is a second Shown handler alongside frmSelvotroSyuppin_Shown.
        ReadRemoteCommand(sender, e)

    End Sub
End Class
End Namespace
