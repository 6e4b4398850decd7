Imports MimeKit
Imports Symeren

''' <summary>
''' The FBA orders window (frmJutyuFBA) opened as frmMain's 注文管理 → FBA opens it: orders fetched by 全注文取得
''' from the backend stand-in, then their confirmation mails sent by メール送信 to its SMTP server.
''' </summary>
<Collection("jutyu")>
Public Class JutyuFBATests
    Implements IDisposable

    Private ReadOnly fx As JutyuFixture

    Public Sub New(fixture As JutyuFixture)
        fx = fixture
        UtilSymeren.WriteDB("Delete * From OrderByReport")
        DataBase.dbEnvironment.Update()
        EmptyMailbox()
    End Sub

    ''' <summary>The buyer's mailbox at the SMTP stand-in, which other tests' mails reach too.</summary>
    Private Sub EmptyMailbox()
        Dim box As String = Path.Combine(fx.DataDir, "mail", "buyer@example.com")
        If Directory.Exists(box) Then Directory.Delete(box, True)
    End Sub

    ''' <summary>The seller's marketplace and the buyer's mailbox are left empty for the other tests.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        JutyuFixture.CloseForms()
        Parameters.isSPAPI = False
        fx.EmptyMarket()
        EmptyMailbox()
    End Sub

    <Fact>
    Public Sub MailSendSendsTheSubjectThePreviewShows()
        JutyuFixture.UseSmtp()
        ' A seller registered on SP-API, whom the window lets in without its notice.
        Parameters.isSPAPI = True
        fx.MarketOrder("503-6000001-0000001", "SKU-F1", "石田 三郎", "AFN")
        fx.MarketOrder("503-6000002-0000002", "SKU-F2", "青木 次郎", "AFN")
        ' As frmMain.btnOrderProc_Click (注文管理, FBA chosen): New frmJutyuFBA(Me), remembered, shown.
        Dim form As New frmJutyuFBA(fx.MainForm)
        fx.MainForm.FBAJutyu = form
        form.Show()
        Application.DoEvents()

        ' 全注文取得: 2 days, 受注開始, and 閉じる once it is done.
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnZenjutyu"))
        Dim zen As frmFBAZenJutu = Application.OpenForms.OfType(Of frmFBAZenJutu)().Single()
        JutyuFixture.Ctl(Of ComboBox)(zen, "cmbDays").SelectedItem = "2"
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(zen, "btnJutyu"))
        Dim deadline As Date = Now.AddSeconds(120)
        Do Until JutyuFixture.Ctl(Of Control)(zen, "btnJutyu").Enabled OrElse Now > deadline
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(zen, "btnCancel"))
        Dim lstOrder As ListBox = JutyuFixture.Ctl(Of ListBox)(form, "lstOrder")
        Assert.Equal(2, lstOrder.Items.Count)

        ' The shipped example title, both orders selected: the preview, then the mails.
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnMsgRestore"))
        lstOrder.SetSelected(1, True)
        Dim preview As List(Of String) = JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnDispPreview"))
        JutyuFixture.Click(JutyuFixture.Ctl(Of Control)(form, "btnMsgSend"))

        Dim subjects As List(Of String) = Directory.GetFiles(Path.Combine(fx.DataDir, "mail", "buyer@example.com")).
            Select(Function(m) MimeMessage.Load(m).Subject).ToList()
        Assert.Equal(2, subjects.Count)
        For Each buyer As String In {"石田 三郎", "青木 次郎"}
            Dim subject As String = "【○○書店】" & buyer & " 様 ご注文ありがとうございました"
            Assert.Contains(subject, subjects)
            Assert.Contains(preview, Function(p) p.Contains(subject & vbCrLf))
        Next
    End Sub
End Class
