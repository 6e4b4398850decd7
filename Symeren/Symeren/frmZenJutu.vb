' Dialog that reports a chosen day count back to the frmJutyu form that opened it, by setting that
' form's ZenjutyDays field and then closing itself; Cancel sets 0 instead. Any exception is shown
' in a message box and logged.
Imports System.Windows.Forms
Imports System.Collections.Specialized                               'NameValueCollectionを追加

Namespace Symeren
Public Class frmZenJutu

    ''' <summary>
    ''' The form passed in here is the only place either button writes its result.
    ''' </summary>
    Public Sub New(_jutyu As frmJutyu)

        ' この呼び出しはデザイナーで必要です。
        InitializeComponent()
        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        Jutyu = _jutyu

    End Sub
    '#########################################################################################
    '      受注情報取得
    '#########################################################################################
    Public Jutyu As frmJutyu
    Private Sub btnJutyu_Click(sender As Object, e As EventArgs) Handles btnJutyu.Click
        Try
            ' Typed text is read when no list item is selected; empty text gives 0, the same value Cancel sends.
            Jutyu.ZenjutyDays = CInt(If(cmbDays.SelectedItem, Val(cmbDays.Text)))
            Me.Close()
        Catch ex As Exception
            ' When an exception occurs, Close is never reached, so the dialog stays open for
            ' another try.
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Jutyu.ZenjutyDays = 0
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.ToString)
            UtilSymeren.ErrorLog(ex.ToString, False)
        End Try
    End Sub
End Class
End Namespace
