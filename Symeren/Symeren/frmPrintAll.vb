' Wraps a report viewer control in a form, passing document assignment, printing, clearing and
' error queries straight through to that control.
Imports JalvoRia

Namespace Symeren
Public Partial Class frmPrintAll
    Public Sub New()
   
        ' この呼び出しは、フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Private Sub PreviewForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Empties the viewer when the form closes, the same as calling Clear.
        Me.ViewerControl1.Clear()
    End Sub

    <CLSCompliant(False)>
    Public WriteOnly Property Document() As VBReport.Document
        Set(ByVal value As VBReport.Document)
            ' The form is brought to the front before the document is handed to the viewer.
            Me.Activate()

            Me.ViewerControl1.Document = value
        End Set
    End Property

    <CLSCompliant(False)>
    Public ReadOnly Property ErrorNo() As VBReport.ErrorNo
        Get
            ' The value is read from the viewer on each access rather than stored on the form.
            Return Me.ViewerControl1.ErrorNo
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.ViewerControl1.ErrorMessage
        End Get
    End Property

    Public Sub Clear()
        Me.ViewerControl1.Clear()
    End Sub

    <CLSCompliant(False)>
    Public Function PrintOut() As VBReport.ErrorNo
        Return Me.ViewerControl1.PrintOut()
    End Function

    <CLSCompliant(False)>
    Public Function PrintOut(ByVal documentName As String, ByVal pageInfo As String, ByVal printCopies As Short) As VBReport.ErrorNo
        ' The document name, page text and copy count go straight to the viewer, and its error
        ' code is returned as-is.
        Return Me.ViewerControl1.PrintOut(documentName, pageInfo, printCopies)
    End Function
End Class
End Namespace
