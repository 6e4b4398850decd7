Imports System.Configuration
Imports System.Runtime.Serialization
Imports Symeren

''' <summary>
''' The program as it stands behind its licence check (frmMain.init): its folder holding
''' SymerenDatabase.mdb made from the shipped schema and the report template, the connection, the
''' settings (Parameters.Init, dbEnvironment), a seller on the MWS route, and the backend stand-in
''' (stubs/SymerenBackend) at the VendorServer address of App.config, with its SMTP server on SmtpPort,
''' on a fresh data folder.
''' MainForm is the frmMain that the order window is opened with; its constructor, which runs the
''' licence check, is not run, only its Form part and its running-job tables are made; as init does,
''' it is stored as the running main window (UtilAzure.MainFrm).
''' </summary>
Public Class JutyuFixture
    Implements IDisposable

    Public Const SellerId As String = "A1JUTYUTEST"
    ''' <summary>SMTP port of the backend stand-in's mail server.</summary>
    Public Const SmtpPort As Integer = 2525
    Public ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "symeren-jutyu-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "symeren-jutyu-backend-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly MainForm As frmMain
    Private ReadOnly server As BackendStandIn
    Private ReadOnly oldDir As String = Environment.CurrentDirectory

    Public Sub New()
        ShippedSchema.CreateDatabase(WorkDir)
        File.Copy(Path.Combine(TestFolders.RepoRoot(), "Symeren", "Symeren", "SymerenReport.xls"), Path.Combine(WorkDir, "SymerenReport.xls"))
        Environment.CurrentDirectory = WorkDir

        Parameters.Init()
        DataBase.dbEnvironment.Update()
        UtilSymeren.SellerID = SellerId
        UtilSymeren.MWSAuthToken = "amzn.mws.test-token"
        UtilSymeren.SpApiOAuthFlag = False
        UtilSymeren.SpApiRefreshToken = ""

        Dim baseUrl As New Uri(ConfigurationManager.AppSettings("VendorServer"))
        Directory.CreateDirectory(Path.Combine(DataDir, "market", SellerId))
        server = New BackendStandIn(DataDir, baseUrl, SmtpPort)
        ' A setup that fails after this point stops the stand-in, which xunit would not dispose.
        Try
            MainForm = CType(FormatterServices.GetUninitializedObject(GetType(frmMain)), frmMain)
            GC.SuppressFinalize(MainForm)
            ' Its Form part is made, so that other threads can hand it work (Invoke) once it has a handle.
            GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(MainForm, Nothing)
            MainForm.processingDic = New Concurrent.ConcurrentDictionary(Of String, Integer)
            MainForm.lastExecTimeDic = New Concurrent.ConcurrentDictionary(Of String, Date)
            ' As init does for the assembly srk.
            UtilSymeren.SystemName = 18
            UtilAzure.MainFrm = MainForm
        Catch
            server.Dispose()
            Throw
        End Try
    End Sub

    ''' <summary>The seller's marketplace file (orders.json, schedules.json) of the backend stand-in.</summary>
    Public Function MarketFile(name As String) As String
        Return Path.Combine(DataDir, "market", SellerId, name)
    End Function

    ''' <summary>
    ''' Puts an order into the seller's marketplace (orders.json of the backend stand-in): a merchant-fulfilled
    ''' one (MFN), which a scheduled order report (schedules.json) picks up, or one that Amazon shipped (AFN).
    ''' </summary>
    Public Sub MarketOrder(id As String, sku As String, buyer As String, Optional channel As String = "MFN")
        File.WriteAllText(MarketFile("schedules.json"), "[{""ReportType"":""_GET_ORDER_REPORT_DATA_SHIPPING_"",""Interval"":""_15_MINUTES_""}]")
        Dim order As String = "{""OrderId"":""" & id & """,""OrderItemId"":""" & id.Replace("-", "") & """,""PurchaseDate"":""" & Now.AddHours(-1).ToString("yyyy-MM-ddTHH:mm:ss") & """," &
                """BuyerEmail"":""buyer@example.com"",""BuyerName"":""" & buyer & """,""Sku"":""" & sku & """,""Title"":""本 " & sku & """,""Quantity"":1," &
                """ItemPrice"":1280,""ShippingPrice"":350,""RecipientName"":""" & buyer & """,""Address1"":""千代田1-1"",""City"":""千代田区""," &
                """State"":""東京都"",""PostalCode"":""100-0001"",""Country"":""JP"",""Channel"":""" & channel & """,""ShipDate"":""" & Now.AddMinutes(-30).ToString("yyyy-MM-ddTHH:mm:ss") & """}"
        Dim ordersFile As String = MarketFile("orders.json")
        Dim orders As String = If(File.Exists(ordersFile), File.ReadAllText(ordersFile).Trim(), "[]")
        File.WriteAllText(ordersFile, orders.TrimEnd("]"c) & If(orders = "[]", "", ",") & order & "]", New UTF8Encoding(False))
    End Sub

    ''' <summary>The scheduled report made of the orders not reported yet counts as taken by an earlier fetch.</summary>
    Public Function TakenEarlier() As Long
        Parameters.LastReportID = UtilAzure.ExcuteGetReportIdListMwsApi(90).Max(Function(r) r.ReportID)
        Return Parameters.LastReportID
    End Function

    ''' <summary>
    ''' Clicks the control as Windows does (OnClick), or the menu item (PerformClick). While its handler runs, each message box is answered
    ''' with its first button and its text returned; another window that opens is handed to onWindow once.
    ''' </summary>
    Public Shared Function Click(c As ComponentModel.Component, Optional onWindow As Action(Of Form) = Nothing) As List(Of String)
        Dim shown As New List(Of String)
        Dim before As New List(Of Form)(Application.OpenForms.Cast(Of Form)())
        Dim busy As Boolean
        Using watch As New Windows.Forms.Timer With {.Interval = 200}
            AddHandler watch.Tick,
                Sub()
                    If busy Then Return
                    busy = True
                    For Each f As Form In Application.OpenForms.Cast(Of Form)().Except(before).ToList()
                        If f.GetType().Name.Contains("MessageBox") Then
                            shown.Add(String.Join(" ", f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                                Where(Function(fi) fi.FieldType Is GetType(String)).Select(Function(fi) CStr(fi.GetValue(f)))))
                            f.Controls.OfType(Of Button)().First().PerformClick()
                        ElseIf onWindow IsNot Nothing Then
                            before.Add(f)
                            onWindow(f)
                        End If
                    Next
                    busy = False
                End Sub
            watch.Start()
            If TypeOf c Is ToolStripItem Then
                CType(c, ToolStripItem).PerformClick()
            Else
                GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {EventArgs.Empty})
            End If
            Application.DoEvents()
        End Using
        Return shown
    End Function

    ''' <summary>The seller's marketplace is left empty, so that its orders reach no other test's fetch.</summary>
    Public Sub EmptyMarket()
        Directory.Delete(Path.GetDirectoryName(MarketFile("orders.json")), True)
        Directory.CreateDirectory(Path.GetDirectoryName(MarketFile("orders.json")))
    End Sub

    ''' <summary>The shop's mail account, sending through the stand-in's SMTP server (no SSL, no POP before SMTP).</summary>
    Public Shared Sub UseSmtp()
        With DataBase.dbEnvironment.Environment
            .SMTPServer = "127.0.0.1"
            .MailAccount = "shop"
            .MailPassWd = UtilSymeren.EncryptString("secret")
            .MailAddress = "shop@example.jp"
        End With
        Parameters.intB = SmtpPort
        Parameters.SmtpUseSsl = False
        Parameters.bolBeforePOP = False
        Parameters.bolA = False
    End Sub

    ''' <summary>The control of that name anywhere in the window.</summary>
    Public Shared Function Ctl(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Every window a test left open is closed.</summary>
    Public Shared Sub CloseForms()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = oldDir
        server.Dispose()
        UtilSymeren.myConnection.Close()
        DeleteFolders(DataDir, WorkDir)
    End Sub
End Class

<CollectionDefinition("jutyu")>
Public Class JutyuCollection
    Implements ICollectionFixture(Of JutyuFixture)
End Class
