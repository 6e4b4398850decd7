' Hosts a report viewer control and exposes it to callers through pass-through members. Write-only
' properties set the document, zoom, fit, save and progress options on the control. Read-only
' properties return its error number and message, and the save and print methods return the
' control's error code. When the control loads, the form shows and enables its save button, sets
' the save kind to None and hides the zoom button. The document in the control is cleared when the
' form closes.
Imports JalvoRia.VBReport

Namespace Symeren
Public Class frmPreview

    ' フォームが閉じられるとき
    Private Sub PreviewForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' ViewerControlの内容を開放する
        ViewerControl1.Clear()

    End Sub

#Region "ViewerControlをラップする"

    ''' <summary>
    ''' ViewerControlにDocumentをセットする
    ''' </summary>
    ''' <value>表示するDocument</value>
    ''' <remarks>DocumentのsSorageはMemoryにしておくこと！</remarks>
    <CLSCompliant(False)> _
    Public WriteOnly Property Document() As Document
        Set(ByVal value As Document)
            ' The form is activated before the document is handed to the control, so the preview
            ' window comes to the front as it is filled.
            Me.Activate()
            ViewerControl1.Document = value
        End Set
    End Property

    ' 表示倍率
    Public WriteOnly Property ViewZoom() As Integer
        Set(ByVal Value As Integer)
            ' Each setter below only forwards its value to the control, and none can be read back
            ' through this form.
            ViewerControl1.ViewZoom = Value
        End Set
    End Property

    ' ぴったりが指定されている時に回転による再計算を行う
    Public WriteOnly Property OverFit() As Boolean
        Set(ByVal Value As Boolean)
            ViewerControl1.OverFit = Value
        End Set
    End Property

    ' 保存するときのメッセージ
    Public WriteOnly Property SaveMessage() As String
        Set(ByVal Value As String)
            ViewerControl1.SaveMessage = Value
        End Set
    End Property

    ' 既定の保存ファイル名
    Public WriteOnly Property SaveFileName() As String
        Set(ByVal Value As String)
            ViewerControl1.SaveFileName = Value
        End Set
    End Property

    ' PDF出力時の進捗表示ダイアログ表示の有無
    Public WriteOnly Property ShowProgressDialog() As Boolean
        Set(ByVal Value As Boolean)
            ViewerControl1.ShowProgressDialog = Value
        End Set
    End Property

    ' PDF出力時の進捗表示ダイアログに表示する説明文
    Public WriteOnly Property ProgressDescription() As String()
        Set(ByVal Value As String())
            ViewerControl1.ProgressDescription = Value
        End Set
    End Property

    ' 保存の種類
    <CLSCompliant(False)> _
    Public WriteOnly Property SaveKind() As SaveKind
        Set(ByVal Value As SaveKind)
            ' The control's Load handler sets SaveKind to None, so a value set here before the
            ' control has loaded is replaced by None.
            ViewerControl1.SaveKind = Value
        End Set
    End Property

    ' エラーの番号
    <CLSCompliant(False)> _
    Public ReadOnly Property ErrorNo() As ErrorNo
        Get
            ' This and ErrorMessage read the control's current error state, so callers can check
            ' them after a save or print call.
            Return ViewerControl1.ErrorNo
        End Get
    End Property

    ' エラーの内容
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return ViewerControl1.ErrorMessage
        End Get
    End Property


    ''' <summary>
    ''' ViewerControlに展開されているDocumentを破棄する
    ''' </summary>
    Public Sub Clear()
        ' Does the same release as the FormClosing handler, so a caller can free the document
        ' without closing the form.
        ViewerControl1.Clear()
    End Sub

    ''' <summary>PDFファイルの保存</summary>
    ''' <param name="fileName">保存ファイル名</param>
    ''' <returns>エラーの場合はエラー番号</returns>
    <CLSCompliant(False)> _
    Public Function SavePdf(ByVal fileName As String) As ErrorNo
        ' The error number comes straight from the control; this form neither checks nor logs it.
        Return ViewerControl1.SavePdf(fileName)
    End Function

    ''' <summary>Excelファイルの保存</summary>
    ''' <param name="fileName">保存ファイル名</param>
    ''' <param name="version">作成するExcelファイルのバージョン</param>
    ''' <returns>エラーの場合はエラー番号</returns>
    <CLSCompliant(False)> _
    Public Function SaveAs(ByVal fileName As String, ByVal version As ExcelVersion) As ErrorNo
        Return ViewerControl1.SaveAs(fileName, version)
    End Function

    ''' <summary>印刷</summary>
    ''' <returns>エラーの場合はエラー番号</returns>
    <CLSCompliant(False)> _
    Public Function PrintOut() As ErrorNo
        Return ViewerControl1.PrintOut()
    End Function

    ''' <summary>印刷</summary>
    ''' <returns>エラーの場合はエラー番号</returns>
    <CLSCompliant(False)> _
    Public Function PrintOut(ByVal documentName As String, ByVal pageInfo As String, ByVal printCopies As Short) As ErrorNo
        ' Same as the parameterless PrintOut, but passes the document name, page information and
        ' copy count through to the control.
        Return ViewerControl1.PrintOut(documentName, pageInfo, printCopies)
    End Function

#End Region

    ' ViewerControlのロード時に保存・ズームボタンの表示を設定する
    Private Sub ViewerControl1_Loadcompleted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewerControl1.Load
        ' 保存ボタンを表示＆有効にする
        ViewerControl1.ShowSaveButton = True
        ' The save button is shown and enabled on every load, while the zoom button is hidden.
        ViewerControl1.EnableSaveButton = True
        ' 保存ボタンが押さた時に行う動作を指定
        ViewerControl1.SaveKind = JalvoRia.VBReport.SaveKind.None
        ' ズームボタンを非表示にする
        ViewerControl1.ShowZoomButton = False

    End Sub

End Class
End Namespace
