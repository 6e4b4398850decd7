' Sets up the form and its disposal, and holds two three-slot name arrays for other shipping
' methods and other delivery companies.
Imports System.Runtime.CompilerServices
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Data.SqlClient

Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。

#Region " 変数 "
    ''' <summary> その他の配送方法の名称配列 </summary>
    Private otherShipMethodName() As String = {String.Empty, String.Empty, String.Empty}
    ''' <summary> その他の宅配便会社の名称配列 </summary>
    Private otherDeliveryName() As String = {String.Empty, String.Empty, String.Empty}
#End Region

    ''' <summary>
    ''' Builds the designer-created controls before anything else uses them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit dispose, not from the finalizer.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
