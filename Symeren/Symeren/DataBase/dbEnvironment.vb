Imports Symeren.Parameters

Namespace Symeren.DataBase
    ''' <summary>
    ''' Holds every setting of the tool, read from and written to the single-row Environment table.
    ''' The constructor is private, so the shared Environment is the only instance.
    ''' </summary>
    Public Class dbEnvironment
        ''' <summary>
        ''' Creating this instance runs Load, so the first access to Environment already reads the
        ''' database.
        ''' </summary>
        Public Shared Environment As New dbEnvironment
        ''' <summary>
        ''' Re-reads the table into the shared instance. Values set but not saved are overwritten.
        ''' </summary>
        Public Shared Sub Update()
            ' Update is shared, so callers need no reference to the instance. It reloads the one
            ' object that every caller already holds, so a change shows up for all of them at
            ' once. The four Off fields are refreshed even when ReadDB returns Nothing, because
            ' Load sets them before it queries the table.
            Environment.Load()
        End Sub
        ''' <summary>
        ''' Kept private so that the shared Environment stays the only instance.
        ''' </summary>
        Private Sub New()
            ' The shared field initializer runs this the first time the class is touched. If Load
            ' throws here, for example at Rows(0) on an empty Environment table, the exception
            ' escapes as a TypeInitializationException, and the class cannot be used for the rest
            ' of the process.
            Me.Load()
        End Sub
        ''' <summary>
        ''' Each private field below backs one property and one column. Save's column list names 86
        ''' columns, one for each of these 86 fields, but in its own order, not in the order they
        ''' are declared here.
        ''' </summary>
        Private strMailAccount As String
        Private strMailPassWd As String
        Private strMailAddress As String
        Private strSMTPServer As String
        Private strPOPServer As String
        Private bolMailCheckFlg01 As Boolean
        Private intMailCheckInterval As Integer
        Private bolMailCheckFlg02 As Boolean
        Private datMailCheckTime02 As Date
        Private bolMailCheckFlg03 As Boolean
        Private datMailCheckTime03 As Date
        Private bolMailCheckFlg04 As Boolean
        Private datMailCheckTime04 As Date

        Private strMailSigneture As String
        Private strOrderConfirmNewGreeting As String
        Private strOrderConfirmRepGreeting As String
        Private strDeliveryGreeting As String
        Private strDeliveryYamato As String
        Private strDeliverySagawa As String
        Private strDeliverySashi As String
        Private strDeliveryYupack As String
        Private strDeliveryExpress500 As String
        Private strDeliveryClickPost As String
        Private strDeliveryYuPacket As String
        Private strDeliveryOther1 As String
        Private strDeliveryOther2 As String
        Private strDeliveryOther3 As String
        ''' <summary>
        ''' This field is an Integer behind a String property. Save writes the field with CStr, so
        ''' the column always gets plain digits rather than the text a caller assigned: "03" is
        ''' stored as 3 and saved as 3.
        ''' </summary>
        Private intDeliveryMailDefault As Integer

        Private intJudgeNoStock As Integer
        Private bolCPUnderPriceFlg As Boolean
        Private intCPUnderPrice As Integer
        Private bolCPSecandPriceChkFlg As Boolean
        Private intCPSecandPriceChk As Integer
        Private bolCPIgnoreSellerFlg As Boolean
        Private strCPIgnoreSeller1 As String
        Private strCPIgnoreSeller2 As String
        Private strCPIgnoreSeller3 As String
        Private strCPIgnoreSeller4 As String
        Private strCPIgnoreSeller5 As String
        Private bolCPIgnoreBeginneFlg As Boolean
        Private bolCPThisYearExcept As Boolean
        Private dblCPOnlyOnePrice As Double
        Private intCPOnlyOnePricePeriod As Integer
        ''' <summary>
        ''' Despite the int prefix, these ten fields and their StoreJudge properties are Double, and
        ''' nothing in this class rounds them. A fractional value set here therefore goes through
        ''' Load and Save unchanged, unlike CPOnlyOnePrice.
        ''' </summary>
        Private intStoreJudge01 As Double
        Private intStoreJudge02 As Double
        Private intStoreJudge03 As Double
        Private intStoreJudge04 As Double
        Private intStoreJudge05 As Double
        Private intStoreJudge06 As Double
        Private intStoreJudge07 As Double
        Private intStoreJudge08 As Double
        Private intStoreJudge09 As Double
        Private intStoreJudge10 As Double
        Private intCPCompRanking3 As Integer
        Private intCPCondition3 As Integer
        Private intCPCompRanking4 As Integer
        Private intCPCondition4 As Integer
        Private intCPConditionMatch4 As Integer
        Private intCPUnconditionalPeriod As Integer

        Private bolOSMargePrint As Boolean
        Private bolOSLabelPrintFlg As Boolean
        Private intOSLabelPrintSheet As Integer
        Private bolOSMultiOrder As Boolean
        Private bolOSTranDetail As Boolean
        Private strOSGreeting As String
        Private strOSSheetSigneture As String
        Private bolOCommentFlg As Boolean
        Private strOComment As String
        Private bolOSKUFlg As Boolean
        Private strOSKUPrefix As String
        Private bolOOverSeaFlg As Boolean
        Private intOOverSeaSelect As Integer
        Private intCondition As Integer
        Private intBuyPrice As Integer
        Private bolOOverSeaPriceFlg As Boolean
        Private intOOverSeaPrice As Integer
        Private bolOMobileMailSend As Boolean
        Private strOMobileMeilAddress1 As String
        Private strOMobileMeilAddress2 As String
        Private bolOOrderProcAutoFlg As Boolean
        Private intOOrderProcState As Integer
        ''' <summary>
        ''' The user ID is kept as ordinary text and quoted by Save. Only the password field that
        ''' follows goes through DecryptString when it is read.
        ''' </summary>
        Private strOAMPUserID As String
        Private strOAMPPassWd As String

        Private bolAllLowPrice As Boolean
        Private bolLimitRate As Boolean
        Private intLimitRate As Integer

        ''' <summary>
        ''' These four public fields are set at the start of every Load from bolE, bolD, intC and
        ''' strD. They are not part of the Environment table, and Save never writes them.
        ''' </summary>
        Public isOffP As Boolean
        ''' <summary>
        ''' These are public fields, not properties, so any caller can change them. The next Load
        ''' overwrites any such change from bolE, bolD, intC and strD, and that includes the reload
        ''' at the end of every Save.
        ''' </summary>
        Public isOffEn As Boolean
        Public OffP As Double
        Public OffEn As Integer

        ''' <summary>
        ''' Fills the fields from the first row of the Environment table, going through the property
        ''' setters. The setters convert types and keep passwords in their stored form.
        ''' </summary>
        Public Sub Load()
            ' These run before the table query. They therefore refresh even when ReadDB returns
            ' Nothing, in which case the settings below keep their old values.
            isOffEn = bolE
            isOffP = bolD
            OffEn = intC
            ' When strD is not numeric, OffP keeps its current value, which is 0 on the first
            ' load.
            If IsNumeric(strD) Then
                ' IsNumeric guards CDbl, so a strD such as abc cannot throw here. A numeric strD
                ' such as 1.5 gives OffP = 1.5.
                OffP = CDbl(strD)
            End If
            ' When ReadDB returns Nothing, every setting keeps its current value, which is the
            ' type default on the first load.
            Dim ds As DataSet = ReadDB("Select * From Environment", "Environment")
            If ds IsNot Nothing Then
                ' Only the first row is read, so the table must hold at least one. Save keeps it
                ' at exactly one.
                Dim dr As DataRow = ds.Tables(0).Rows(0)
                ' Each dr(...) returns an Object, which is converted to the property's type on
                ' assignment; this needs Option Strict Off. A NULL in any column other than
                ' MailPassWd throws InvalidCastException partway through. The properties assigned
                ' before that point keep their new values, and the rest keep their old ones.
                Me.MailAccount = dr("MailAccount")
                ' MailPassWd is the only column checked for NULL. When it is NULL, the field keeps
                ' its earlier value, which is Nothing on the first load. Every other column is
                ' assigned directly and must hold a value that converts to its property's type.
                If Not IsDBNull(dr("MailPassWd")) Then Me.MailPassWd = dr("MailPassWd")
                Me.MailAddress = dr("MailAddress")
                Me.SMTPServer = dr("SMTPServer")
                Me.POPServer = dr("POPServer")
                ' A Boolean column converts directly to these flags. A numeric column would also
                ' convert: 0 becomes False and any other number becomes True.
                Me.MailCheckFlg01 = dr("MailCheckFlg01")
                Me.MailCheckInterval = dr("MailCheckInterval")
                Me.MailCheckFlg02 = dr("MailCheckFlg02")
                Me.MailCheckTime02 = dr("MailCheckTime02")
                Me.MailCheckFlg03 = dr("MailCheckFlg03")
                Me.MailCheckTime03 = dr("MailCheckTime03")
                Me.MailCheckFlg04 = dr("MailCheckFlg04")
                Me.MailCheckTime04 = dr("MailCheckTime04")

                Me.MailSigneture = dr("MailSigneture")
                Me.OrderConfirmNewGreeting = dr("OrderConfirmNewGreeting")
                Me.OrderConfirmRepGreeting = dr("OrderConfirmRepGreeting")
                Me.DeliveryGreeting = dr("DeliveryGreeting")
                Me.DeliveryYamato = dr("DeliveryYamato")
                Me.DeliverySagawa = dr("DeliverySagawa")
                Me.DeliverySashi = dr("DeliverySashi")
                Me.DeliveryYupack = dr("DeliveryYupack")
                Me.DeliveryExpress500 = dr("DeliveryExpress500")
                ' Column DeliveryOther feeds DeliveryOther1, while DeliveryOther2 and
                ' DeliveryOther3 have columns of their own name. Save writes DeliveryOther1 back
                ' to DeliveryOther.
                Me.DeliveryOther1 = dr("DeliveryOther")
                ' The Object value goes through the String setter, which turns it back into the
                ' Integer field. A stored 2 becomes "2" on the way in and 2 again in the field.
                Me.DeliveryMailDefault = dr("DeliveryMailDefault")

                Me.JudgeNoStock = dr("JudgeNoStock")
                Me.CPUnderPriceFlg = dr("CPUnderPriceFlg")
                Me.CPUnderPrice = dr("CPUnderPrice")
                Me.CPSecandPriceChkFlg = dr("CPSecandPriceChkFlg")
                Me.CPSecandPriceChk = dr("CPSecandPriceChk")
                Me.CPIgnoreSellerFlg = dr("CPIgnoreSellerFlg")
                Me.CPIgnoreSeller1 = dr("CPIgnoreSeller1")
                Me.CPIgnoreSeller2 = dr("CPIgnoreSeller2")
                Me.CPIgnoreSeller3 = dr("CPIgnoreSeller3")
                Me.CPIgnoreSeller4 = dr("CPIgnoreSeller4")
                Me.CPIgnoreSeller5 = dr("CPIgnoreSeller5")
                Me.CPIgnoreBeginneFlg = dr("CPIgnoreBeginneFlg")
                Me.CPThisYearExcept = dr("CPThisYearExcept")
                Me.CPOnlyOnePrice = dr("CPOnlyOnePrice")
                Me.CPOnlyOnePricePeriod = dr("CPOnlyOnePricePeriod")
                Me.StoreJudge01 = dr("StoreJudge01")
                Me.StoreJudge02 = dr("StoreJudge02")
                Me.StoreJudge03 = dr("StoreJudge03")
                Me.StoreJudge04 = dr("StoreJudge04")
                Me.StoreJudge05 = dr("StoreJudge05")
                Me.StoreJudge06 = dr("StoreJudge06")
                Me.StoreJudge07 = dr("StoreJudge07")
                Me.StoreJudge08 = dr("StoreJudge08")
                Me.StoreJudge09 = dr("StoreJudge09")
                Me.StoreJudge10 = dr("StoreJudge10")

                ' Load looks up each column by name, so the order of these assignments does not
                ' matter. Only the two lists in Save must stay aligned with each other.
                Me.CPCompRanking3 = dr("CPCompRanking3")
                Me.CPCondition3 = dr("CPCondition3")
                Me.CPCompRanking4 = dr("CPCompRanking4")
                Me.CPCondition4 = dr("CPCondition4")
                Me.CPConditionMatch4 = dr("CPConditionMatch4")
                Me.CPUnconditionalPeriod = dr("CPUnconditionalPeriod")

                ' From OSMargePrint through OOverSeaSelect, each property reads the column of the
                ' same name. The first exceptions after this block are Condition and BuyPrice.
                Me.OSMargePrint = dr("OSMargePrint")
                Me.OSLabelPrintFlg = dr("OSLabelPrintFlg")
                Me.OSLabelPrintSheet = dr("OSLabelPrintSheet")
                Me.OSMultiOrder = dr("OSMultiOrder")
                Me.OSTranDetail = dr("OSTranDetail")
                Me.OSGreeting = dr("OSGreeting")
                Me.OSSheetSigneture = dr("OSSheetSigneture")
                Me.OCommentFlg = dr("OCommentFlg")
                Me.OComment = dr("OComment")
                Me.OSKUFlg = dr("OSKUFlg")
                Me.OSKUPrefix = dr("OSKUPrefix")
                Me.OOverSeaFlg = dr("OOverSeaFlg")
                Me.OOverSeaSelect = dr("OOverSeaSelect")
                ' Column names differ here: OCondition feeds Condition and OLowPrice feeds
                ' BuyPrice. Save uses the same pairing.
                Me.Condition = dr("OCondition")
                Me.BuyPrice = dr("OLowPrice")
                Me.OOverSeaPriceFlg = dr("OOverSeaPriceFlg")
                Me.OOverSeaPrice = dr("OOverSeaPrice")
                Me.OMobileMailSend = dr("OMobileMailSend")
                Me.OMobileMeilAddress1 = dr("OMobileMeilAddress1")
                Me.OMobileMeilAddress2 = dr("OMobileMeilAddress2")
                Me.OOrderProcAutoFlg = dr("OOrderProcAutoFlg")
                Me.OOrderProcState = dr("OOrderProcState")
                Me.OAMPUserID = dr("OAMPUserID")
                ' The column text goes straight into the stored password field. Unlike MailPassWd,
                ' this column is not checked for NULL, so it must hold text or the load stops
                ' here.
                Me.OAMPPassWd = dr("OAMPPassWd")

                Me.AllLowPrice = dr("AllLowPrice")
                ' Column LimitRateFlg feeds isLimitRate, and Save writes it back to the same
                ' column.
                Me.isLimitRate = dr("LimitRateFlg")
                Me.LimitRate = dr("LimitRate")

                ' These four Delivery texts are read last here and also fill the last four
                ' positions in Save's column list. Their property declarations, however, sit among
                ' the other Delivery properties.
                Me.DeliveryClickPost = dr("DeliveryClickPost")
                Me.DeliveryYuPacket = dr("DeliveryYuPacket")
                Me.DeliveryOther2 = dr("DeliveryOther2")
                Me.DeliveryOther3 = dr("DeliveryOther3")
                ' This only clears the local variable. The DataSet still holds the row until ds
                ' goes out of scope when Load returns.
                dr = Nothing
            End If
        End Sub
        ''' <summary>
        ''' Doubles each single quote so the text can sit inside a quoted SQL literal, e.g. it's
        ''' becomes it''s. A Nothing value gives Nothing, which concatenates as an empty string, so
        ''' that column is saved as ''.
        ''' </summary>
        Private Shared Function SqlText(value As String) As String
            ' Only apostrophes change, and each one is doubled, so a'b'c becomes a''b''c and the
            ' text grows by one character per apostrophe. Line breaks and every other character
            ' pass through as they are.
            Return Replace(value, "'", "''")
        End Function
        ''' <summary>
        ''' Writes all settings as one new row and then reloads them.
        ''' </summary>
        Public Sub Save()
            Dim strSQL As String
            ' The column list and the value list must match one for one and in the same order.
            ' Adding a setting means a column here, a value in the same position below, a line in
            ' Load, a field and a property.
            strSQL = "Insert Into Environment (MailAccount,MailPassWd,MailAddress,SMTPServer,POPServer,MailCheckFlg01,"
            strSQL &= "MailCheckInterval,MailCheckFlg02,MailCheckTime02,MailCheckFlg03,MailCheckTime03,"
            strSQL &= "MailCheckFlg04,MailCheckTime04,MailSigneture,OrderConfirmNewGreeting,OrderConfirmRepGreeting,"
            strSQL &= "DeliveryGreeting,DeliveryYamato,DeliverySagawa,DeliverySashi,DeliveryYupack,DeliveryExpress500,"
            strSQL &= "DeliveryOther,DeliveryMailDefault,JudgeNoStock,CPUnderPriceFlg,CPUnderPrice,CPSecandPriceChkFlg,"
            strSQL &= "CPSecandPriceChk,CPIgnoreSellerFlg,CPIgnoreSeller1,CPIgnoreSeller2,CPIgnoreSeller3,"
            strSQL &= "CPIgnoreSeller4,CPIgnoreSeller5,CPIgnoreBeginneFlg,CPThisYearExcept,CPOnlyOnePrice,CPOnlyOnePricePeriod,"
            ' StoreJudge01 to StoreJudge10 take positions 40 to 49 of the 86 columns. Their values
            ' come right after CPOnlyOnePricePeriod in the value list.
            strSQL &= "StoreJudge01,StoreJudge02,StoreJudge03,StoreJudge04,StoreJudge05,StoreJudge06,StoreJudge07,StoreJudge08,"
            strSQL &= "StoreJudge09,StoreJudge10,CPCompRanking3,CPCondition3,CPCompRanking4,CPCondition4,CPConditionMatch4,"
            strSQL &= "CPUnconditionalPeriod,OSMargePrint,OSLabelPrintFlg,OSLabelPrintSheet,OSMultiOrder,OSTranDetail,OSGreeting,"
            strSQL &= "OSSheetSigneture,OCommentFlg,OComment,OSKUFlg,OSKUPrefix,OOverSeaFlg,OOverSeaSelect,OCondition,OLowPrice,OOverSeaPriceFlg,"
            strSQL &= "OOverSeaPrice,OMobileMailSend,OMobileMeilAddress1,OMobileMeilAddress2,OOrderProcAutoFlg,OOrderProcState,"
            strSQL &= "OAMPUserID,OAMPPassWd,AllLowPrice,LimitRateFlg,LimitRate,"
            ' The closing parenthesis ends the column list. The value list below must produce
            ' exactly 86 comma-separated entries in the same order, or the insert fails or puts
            ' values in the wrong columns.
            strSQL &= "DeliveryClickPost,DeliveryYuPacket,DeliveryOther2,DeliveryOther3)"
            ' The values come from the fields, not the properties, so both passwords are written
            ' in their stored form rather than decrypted. Text goes through SqlText and is quoted.
            ' Numbers and flags are inserted bare, and flags appear as True or False.
            strSQL &= " Values ( '" & SqlText(strMailAccount) & "','" & SqlText(strMailPassWd) & "','" & SqlText(strMailAddress) & "','" & SqlText(strSMTPServer) & "','" & SqlText(strPOPServer) & "',"
            ' Only hour and minute are written, so a check time of 09:05:30 comes back as 09:05
            ' after the reload, and any date part is lost.
            strSQL &= CStr(bolMailCheckFlg01) & "," & CStr(intMailCheckInterval) & "," & CStr(bolMailCheckFlg02) & ",'" & Format(datMailCheckTime02, "HH:mm") & "',"
            ' The trailing ,' opens the quote for MailSigneture on the next line. Several value
            ' lines end this way, so the quote opened at the end of one line is closed on the line
            ' that follows. Moving a text value between lines means moving its quotes with it.
            strSQL &= CStr(bolMailCheckFlg03) & ",'" & Format(datMailCheckTime03, "HH:mm") & "'," & CStr(bolMailCheckFlg04) & ",'" & Format(datMailCheckTime04, "HH:mm") & "','"
            strSQL &= SqlText(strMailSigneture) & "','" & SqlText(strOrderConfirmNewGreeting) & "','" & SqlText(strOrderConfirmRepGreeting) & "','"
            strSQL &= SqlText(strDeliveryGreeting) & "','" & SqlText(strDeliveryYamato) & "','" & SqlText(strDeliverySagawa) & "','" & SqlText(strDeliverySashi) & "','"
            ' intDeliveryMailDefault is written bare as the Integer field through CStr, not
            ' through the String property. It therefore always lands as digits in the
            ' DeliveryMailDefault position.
            strSQL &= SqlText(strDeliveryYupack) & "','" & SqlText(strDeliveryExpress500) & "','" & SqlText(strDeliveryOther1) & "'," & CStr(intDeliveryMailDefault) & ","
            strSQL &= CStr(intJudgeNoStock) & "," & CStr(bolCPUnderPriceFlg) & "," & CStr(intCPUnderPrice) & "," & CStr(bolCPSecandPriceChkFlg) & ","
            strSQL &= CStr(intCPSecandPriceChk) & "," & CStr(bolCPIgnoreSellerFlg) & ",'" & SqlText(strCPIgnoreSeller1) & "','" & SqlText(strCPIgnoreSeller2) & "','"
            strSQL &= SqlText(strCPIgnoreSeller3) & "','" & SqlText(strCPIgnoreSeller4) & "','" & SqlText(strCPIgnoreSeller5) & "'," & CStr(bolCPIgnoreBeginneFlg) & ","
            ' CStr(dblCPOnlyOnePrice) gives a whole number such as 14, because that field only
            ' ever receives whole numbers. The StoreJudge values that start here are Doubles and
            ' keep whatever fraction they hold.
            strSQL &= CStr(bolCPThisYearExcept) & "," & CStr(dblCPOnlyOnePrice) & "," & CStr(intCPOnlyOnePricePeriod) & "," & CStr(intStoreJudge01) & ","
            strSQL &= CStr(intStoreJudge02) & "," & CStr(intStoreJudge03) & "," & CStr(intStoreJudge04) & "," & CStr(intStoreJudge05) & "," & CStr(intStoreJudge06) & ","
            strSQL &= CStr(intStoreJudge07) & "," & CStr(intStoreJudge08) & "," & CStr(intStoreJudge09) & "," & CStr(intStoreJudge10) & "," & CStr(intCPCompRanking3) & ","
            strSQL &= CStr(intCPCondition3) & "," & CStr(intCPCompRanking4) & "," & CStr(intCPCondition4) & "," & CStr(intCPConditionMatch4) & "," & CStr(intCPUnconditionalPeriod) & ","
            strSQL &= CStr(bolOSMargePrint) & "," & CStr(bolOSLabelPrintFlg) & "," & CStr(intOSLabelPrintSheet) & "," & CStr(bolOSMultiOrder) & "," & CStr(bolOSTranDetail) & ",'"
            strSQL &= SqlText(strOSGreeting) & "','" & SqlText(strOSSheetSigneture) & "'," & CStr(bolOCommentFlg) & ",'" & SqlText(strOComment) & "'," & CStr(bolOSKUFlg) & ",'" & SqlText(strOSKUPrefix) & "',"
            strSQL &= CStr(bolOOverSeaFlg) & "," & CStr(intOOverSeaSelect) & "," & CStr(intCondition) & "," & CStr(intBuyPrice) & "," & CStr(bolOOverSeaPriceFlg) & "," & CStr(intOOverSeaPrice) & "," & CStr(bolOMobileMailSend) & ",'"
            strSQL &= SqlText(strOMobileMeilAddress1) & "','" & SqlText(strOMobileMeilAddress2) & "'," & CStr(bolOOrderProcAutoFlg) & "," & CStr(intOOrderProcState) & ",'" & SqlText(strOAMPUserID) & "','"
            strSQL &= SqlText(strOAMPPassWd) & "'," & CStr(bolAllLowPrice) & "," & CStr(bolLimitRate) & "," & CStr(intLimitRate) & ",'"
            ' The final ') closes the last quoted text and the Values list. Nothing is appended
            ' after it, so this is where the statement ends.
            strSQL &= SqlText(strDeliveryClickPost) & "','" & SqlText(strDeliveryYuPacket) & "','" & SqlText(strDeliveryOther2) & "','" & SqlText(strDeliveryOther3) & "')"
            ' The new row is written once before any row is deleted, so an insert that fails (a
            ' text too long for its column, say) leaves the stored row as it was. Then every row is
            ' deleted and the new row written again, so the table keeps exactly the one row that
            ' Load reads.
            WriteDB(strSQL)
            WriteDB("Delete * From Environment")
            ' This second insert reuses the exact text of the first one, which has just been
            ' written once. The row that stays in the table is therefore identical to that first
            ' row, and nothing set between the two calls is included.
            WriteDB(strSQL)
            ' Reloading runs the values just written back through the setters, so check times are
            ' cut to the minute and CPOnlyOnePrice is rounded. The four Off fields are also reset
            ' from their sources. Because the constructor is private, Environment is this same
            ' instance.
            Environment.Load()
        End Sub
        ''' <summary>
        ''' Like most properties below, this is a plain pass-through to its field. Load writes
        ''' through the setters, while Save reads the fields directly. A setter that changed its
        ''' value would therefore change what Load keeps, and so what Save writes.
        ''' </summary>
        Public Property MailAccount As String
            Get
                Return strMailAccount
            End Get
            Set(value As String)
                strMailAccount = value
            End Set
        End Property
        ''' <summary>
        ''' The setter stores the value unchanged and only the getter decrypts, so the field always
        ''' holds the stored (encrypted) form. Load passes the column text straight in, and Save
        ''' writes the field as it is. Anything assigned here must already be in that stored form.
        ''' </summary>
        Public Property MailPassWd As String
            Get
                ' The result is never cached, so every read calls DecryptString again. A caller
                ' that needs the text several times can keep it in a local variable.
                Return DecryptString(strMailPassWd)
            End Get
            Set(value As String)
                strMailPassWd = value
            End Set
        End Property
        Public Property MailAddress As String
            Get
                Return strMailAddress
            End Get
            Set(value As String)
                strMailAddress = value
            End Set
        End Property
        Public Property SMTPServer As String
            Get
                Return strSMTPServer
            End Get
            Set(value As String)
                strSMTPServer = value
            End Set
        End Property
        Public Property POPServer As String
            Get
                Return strPOPServer
            End Get
            Set(value As String)
                strPOPServer = value
            End Set
        End Property
        ''' <summary>
        ''' Unlike flags 02 to 04, flag 01 has no check time beside it in Save's lists.
        ''' MailCheckInterval follows it instead.
        ''' </summary>
        Public Property MailCheckFlg01 As Boolean
            Get
                Return bolMailCheckFlg01
            End Get
            Set(value As Boolean)
                bolMailCheckFlg01 = value
            End Set
        End Property
        ''' <summary>
        ''' This is a plain Integer, and no unit or range is enforced here. Save writes it bare, so
        ''' 15 is stored as 15.
        ''' </summary>
        Public Property MailCheckInterval As Integer
            Get
                Return intMailCheckInterval
            End Get
            Set(value As Integer)
                intMailCheckInterval = value
            End Set
        End Property
        Public Property MailCheckFlg02 As Boolean
            Get
                Return bolMailCheckFlg02
            End Get
            Set(value As Boolean)
                bolMailCheckFlg02 = value
            End Set
        End Property
        Public Property MailCheckTime02 As Date
            Get
                Return datMailCheckTime02
            End Get
            Set(value As Date)
                ' The setter keeps any Date, including a date part and seconds, until a Save and
                ' reload cut it down. Nothing here ties it to MailCheckFlg02, so a time is kept
                ' and saved even while that flag is False.
                datMailCheckTime02 = value
            End Set
        End Property
        Public Property MailCheckFlg03 As Boolean
            Get
                Return bolMailCheckFlg03
            End Get
            Set(value As Boolean)
                bolMailCheckFlg03 = value
            End Set
        End Property
        Public Property MailCheckTime03 As Date
            Get
                Return datMailCheckTime03
            End Get
            Set(value As Date)
                datMailCheckTime03 = value
            End Set
        End Property
        Public Property MailCheckFlg04 As Boolean
            Get
                Return bolMailCheckFlg04
            End Get
            Set(value As Boolean)
                bolMailCheckFlg04 = value
            End Set
        End Property
        Public Property MailCheckTime04 As Date
            Get
                Return datMailCheckTime04
            End Get
            Set(value As Date)
                datMailCheckTime04 = value
            End Set
        End Property
        ''' <summary>
        ''' Multi-line text can be stored here. Save only doubles apostrophes, so line breaks go
        ''' into the SQL literal as they are, and Load returns them unchanged.
        ''' </summary>
        Public Property MailSigneture As String
            Get
                Return strMailSigneture
            End Get
            Set(value As String)
                strMailSigneture = value
            End Set
        End Property
        Public Property OrderConfirmNewGreeting As String
            Get
                Return strOrderConfirmNewGreeting
            End Get
            Set(value As String)
                strOrderConfirmNewGreeting = value
            End Set
        End Property
        Public Property OrderConfirmRepGreeting As String
            Get
                Return strOrderConfirmRepGreeting
            End Get
            Set(value As String)
                strOrderConfirmRepGreeting = value
            End Set
        End Property
        Public Property DeliveryGreeting As String
            Get
                Return strDeliveryGreeting
            End Get
            Set(value As String)
                strDeliveryGreeting = value
            End Set
        End Property
        Public Property DeliveryYamato As String
            Get
                Return strDeliveryYamato
            End Get
            Set(value As String)
                strDeliveryYamato = value
            End Set
        End Property
        Public Property DeliverySagawa As String
            Get
                Return strDeliverySagawa
            End Get
            Set(value As String)
                strDeliverySagawa = value
            End Set
        End Property
        Public Property DeliverySashi As String
            Get
                Return strDeliverySashi
            End Get
            Set(value As String)
                strDeliverySashi = value
            End Set
        End Property
        Public Property DeliveryYupack As String
            Get
                Return strDeliveryYupack
            End Get
            Set(value As String)
                strDeliveryYupack = value
            End Set
        End Property
        Public Property DeliveryExpress500 As String
            Get
                Return strDeliveryExpress500
            End Get
            Set(value As String)
                strDeliveryExpress500 = value
            End Set
        End Property
        ''' <summary>
        ''' This property is declared among the other Delivery texts, but it is read and saved last,
        ''' after LimitRate. The order of the property declarations has no effect on either.
        ''' </summary>
        Public Property DeliveryClickPost As String
            Get
                Return strDeliveryClickPost
            End Get
            Set(value As String)
                strDeliveryClickPost = value
            End Set
        End Property
        Public Property DeliveryYuPacket As String
            Get
                Return strDeliveryYuPacket
            End Get
            Set(value As String)
                strDeliveryYuPacket = value
            End Set
        End Property
        Public Property DeliveryOther1 As String
            Get
                Return strDeliveryOther1
            End Get
            Set(value As String)
                strDeliveryOther1 = value
            End Set
        End Property
        Public Property DeliveryOther2 As String
            Get
                Return strDeliveryOther2
            End Get
            Set(value As String)
                strDeliveryOther2 = value
            End Set
        End Property
        Public Property DeliveryOther3 As String
            Get
                Return strDeliveryOther3
            End Get
            Set(value As String)
                strDeliveryOther3 = value
            End Set
        End Property
        ''' <summary>
        ''' The property is String over an Integer field. The setter converts the text implicitly,
        ''' so "3" is kept as 3 and text that is not a number throws InvalidCastException. The
        ''' getter always returns the digits, e.g. "3".
        ''' </summary>
        Public Property DeliveryMailDefault As String
            Get
                Return CStr(intDeliveryMailDefault)
            End Get
            Set(value As String)
                intDeliveryMailDefault = value
            End Set
        End Property
        ''' <summary>
        ''' Integer properties like this one convert whatever Load passes in. If a column held a
        ''' fraction, Visual Basic would round it to the nearest even number on the way in, so 7.5
        ''' becomes 8 and 6.5 becomes 6.
        ''' </summary>
        Public Property CPUnderPrice As Integer
            Get
                Return intCPUnderPrice
            End Get
            Set(value As Integer)
                intCPUnderPrice = value
            End Set
        End Property
        Public Property CPSecandPriceChkFlg As Boolean
            Get
                Return bolCPSecandPriceChkFlg
            End Get
            Set(value As Boolean)
                bolCPSecandPriceChkFlg = value
            End Set
        End Property
        Public Property CPSecandPriceChk As Integer
            Get
                Return intCPSecandPriceChk
            End Get
            Set(value As Integer)
                intCPSecandPriceChk = value
            End Set
        End Property
        Public Property CPIgnoreSellerFlg As Boolean
            Get
                Return bolCPIgnoreSellerFlg
            End Get
            Set(value As Boolean)
                bolCPIgnoreSellerFlg = value
            End Set
        End Property
        ''' <summary>
        ''' The five ignore-seller texts are stored separately from CPIgnoreSellerFlg. None of them
        ''' is cleared or checked when the flag is False, so they survive Save and reload either
        ''' way.
        ''' </summary>
        Public Property CPIgnoreSeller1 As String
            Get
                Return strCPIgnoreSeller1
            End Get
            Set(value As String)
                strCPIgnoreSeller1 = value
            End Set
        End Property
        Public Property CPIgnoreSeller2 As String
            Get
                Return strCPIgnoreSeller2
            End Get
            Set(value As String)
                strCPIgnoreSeller2 = value
            End Set
        End Property
        Public Property CPIgnoreSeller3 As String
            Get
                Return strCPIgnoreSeller3
            End Get
            Set(value As String)
                strCPIgnoreSeller3 = value
            End Set
        End Property
        Public Property CPIgnoreSeller4 As String
            Get
                Return strCPIgnoreSeller4
            End Get
            Set(value As String)
                strCPIgnoreSeller4 = value
            End Set
        End Property
        Public Property CPIgnoreSeller5 As String
            Get
                Return strCPIgnoreSeller5
            End Get
            Set(value As String)
                strCPIgnoreSeller5 = value
            End Set
        End Property
        Public Property CPIgnoreBeginneFlg As Boolean
            Get
                Return bolCPIgnoreBeginneFlg
            End Get
            Set(value As Boolean)
                bolCPIgnoreBeginneFlg = value
            End Set
        End Property
        Public Property CPThisYearExcept As Boolean
            Get
                Return bolCPThisYearExcept
            End Get
            Set(value As Boolean)
                bolCPThisYearExcept = value
            End Set
        End Property
        Public Property CPUnconditionalPeriod As Integer
            Get
                Return intCPUnconditionalPeriod
            End Get
            Set(value As Integer)
                intCPUnconditionalPeriod = value
            End Set
        End Property
        ''' <summary>
        ''' The property is Integer over a Double field, so the field only ever holds whole numbers.
        ''' Load goes through this setter, so a stored 12.5 becomes 12 and 13.5 becomes 14 (Visual
        ''' Basic rounds halves to even). Save then writes that rounded number back.
        ''' </summary>
        Public Property CPOnlyOnePrice As Integer
            Get
                ' Only the setter below ever assigns the field, and always from an Integer. This
                ' narrowing conversion therefore never has to round.
                Return dblCPOnlyOnePrice
            End Get
            Set(value As Integer)
                dblCPOnlyOnePrice = value
            End Set
        End Property
        Public Property CPOnlyOnePricePeriod As Integer
            Get
                Return intCPOnlyOnePricePeriod
            End Get
            Set(value As Integer)
                intCPOnlyOnePricePeriod = value
            End Set
        End Property
        Public Property JudgeNoStock As Integer
            Get
                Return intJudgeNoStock
            End Get
            Set(value As Integer)
                intJudgeNoStock = value
            End Set
        End Property
        Public Property CPUnderPriceFlg As Boolean
            Get
                Return bolCPUnderPriceFlg
            End Get
            Set(value As Boolean)
                bolCPUnderPriceFlg = value
            End Set
        End Property
        Public Property StoreJudge01 As Double
            Get
                Return intStoreJudge01
            End Get
            Set(value As Double)
                intStoreJudge01 = value
            End Set
        End Property
        Public Property StoreJudge02 As Double
            Get
                Return intStoreJudge02
            End Get
            Set(value As Double)
                intStoreJudge02 = value
            End Set
        End Property
        Public Property StoreJudge03 As Double
            Get
                Return intStoreJudge03
            End Get
            Set(value As Double)
                intStoreJudge03 = value
            End Set
        End Property
        Public Property StoreJudge04 As Double
            Get
                Return intStoreJudge04
            End Get
            Set(value As Double)
                intStoreJudge04 = value
            End Set
        End Property
        Public Property StoreJudge05 As Double
            Get
                Return intStoreJudge05
            End Get
            Set(value As Double)
                intStoreJudge05 = value
            End Set
        End Property
        Public Property StoreJudge06 As Double
            Get
                Return intStoreJudge06
            End Get
            Set(value As Double)
                intStoreJudge06 = value
            End Set
        End Property
        Public Property StoreJudge07 As Double
            Get
                Return intStoreJudge07
            End Get
            Set(value As Double)
                intStoreJudge07 = value
            End Set
        End Property
        Public Property StoreJudge08 As Double
            Get
                Return intStoreJudge08
            End Get
            Set(value As Double)
                intStoreJudge08 = value
            End Set
        End Property
        Public Property StoreJudge09 As Double
            Get
                Return intStoreJudge09
            End Get
            Set(value As Double)
                intStoreJudge09 = value
            End Set
        End Property
        Public Property StoreJudge10 As Double
            Get
                Return intStoreJudge10
            End Get
            Set(value As Double)
                intStoreJudge10 = value
            End Set
        End Property
        Public Property CPCompRanking3 As Integer
            Get
                Return intCPCompRanking3
            End Get
            Set(value As Integer)
                intCPCompRanking3 = value
            End Set
        End Property
        Public Property CPCondition3 As Integer
            Get
                Return intCPCondition3
            End Get
            Set(value As Integer)
                intCPCondition3 = value
            End Set
        End Property
        Public Property CPCompRanking4 As Integer
            Get
                Return intCPCompRanking4
            End Get
            Set(value As Integer)
                intCPCompRanking4 = value
            End Set
        End Property
        Public Property CPCondition4 As Integer
            Get
                Return intCPCondition4
            End Get
            Set(value As Integer)
                intCPCondition4 = value
            End Set
        End Property
        Public Property CPConditionMatch4 As Integer
            Get
                Return intCPConditionMatch4
            End Get
            Set(value As Integer)
                intCPConditionMatch4 = value
            End Set
        End Property

        Public Property OSMargePrint As Boolean
            Get
                Return bolOSMargePrint
            End Get
            Set(value As Boolean)
                bolOSMargePrint = value
            End Set
        End Property
        Public Property OSLabelPrintFlg As Boolean
            Get
                Return bolOSLabelPrintFlg
            End Get
            Set(value As Boolean)
                bolOSLabelPrintFlg = value
            End Set
        End Property
        ''' <summary>
        ''' Like every setter in this class, this one has no range check. Any Integer, including 0
        ''' or a negative number, is kept, written bare by Save and read back as it is.
        ''' </summary>
        Public Property OSLabelPrintSheet As Integer
            Get
                Return intOSLabelPrintSheet
            End Get
            Set(value As Integer)
                intOSLabelPrintSheet = value
            End Set
        End Property
        Public Property OSMultiOrder As Boolean
            Get
                Return bolOSMultiOrder
            End Get
            Set(value As Boolean)
                bolOSMultiOrder = value
            End Set
        End Property
        Public Property OSTranDetail As Boolean
            Get
                Return bolOSTranDetail
            End Get
            Set(value As Boolean)
                bolOSTranDetail = value
            End Set
        End Property
        Public Property OSGreeting As String
            Get
                Return strOSGreeting
            End Get
            Set(value As String)
                strOSGreeting = value
            End Set
        End Property
        Public Property OSSheetSigneture As String
            Get
                Return strOSSheetSigneture
            End Get
            Set(value As String)
                strOSSheetSigneture = value
            End Set
        End Property
        Public Property OCommentFlg As Boolean
            Get
                Return bolOCommentFlg
            End Get
            Set(value As Boolean)
                bolOCommentFlg = value
            End Set
        End Property
        Public Property OComment As String
            Get
                Return strOComment
            End Get
            Set(value As String)
                strOComment = value
            End Set
        End Property
        Public Property OSKUFlg As Boolean
            Get
                Return bolOSKUFlg
            End Get
            Set(value As Boolean)
                bolOSKUFlg = value
            End Set
        End Property
        ''' <summary>
        ''' The prefix is kept and saved even when OSKUFlg is False. Save only doubles its
        ''' apostrophes and quotes it.
        ''' </summary>
        Public Property OSKUPrefix As String
            Get
                Return strOSKUPrefix
            End Get
            Set(value As String)
                strOSKUPrefix = value
            End Set
        End Property
        Public Property OOverSeaFlg As Boolean
            Get
                Return bolOOverSeaFlg
            End Get
            Set(value As Boolean)
                bolOOverSeaFlg = value
            End Set
        End Property
        Public Property OOverSeaSelect As Integer
            Get
                Return intOOverSeaSelect
            End Get
            Set(value As Integer)
                intOOverSeaSelect = value
            End Set
        End Property
        Public Property Condition As Integer
            Get
                Return intCondition
            End Get
            Set(value As Integer)
                intCondition = value
            End Set
        End Property
        Public Property BuyPrice As Integer
            Get
                Return intBuyPrice
            End Get
            Set(value As Integer)
                intBuyPrice = value
            End Set
        End Property

        Public Property OOverSeaPriceFlg As Boolean
            Get
                Return bolOOverSeaPriceFlg
            End Get
            Set(value As Boolean)
                bolOOverSeaPriceFlg = value
            End Set
        End Property
        Public Property OOverSeaPrice As Integer
            Get
                Return intOOverSeaPrice
            End Get
            Set(value As Integer)
                intOOverSeaPrice = value
            End Set
        End Property
        Public Property OMobileMailSend As Boolean
            Get
                Return bolOMobileMailSend
            End Get
            Set(value As Boolean)
                bolOMobileMailSend = value
            End Set
        End Property
        ''' <summary>
        ''' Addresses are kept as free text, and nothing here checks their format. An apostrophe in
        ''' an address is doubled only when Save builds the SQL, never in the field itself.
        ''' </summary>
        Public Property OMobileMeilAddress1 As String
            Get
                Return strOMobileMeilAddress1
            End Get
            Set(value As String)
                strOMobileMeilAddress1 = value
            End Set
        End Property
        Public Property OMobileMeilAddress2 As String
            Get
                Return strOMobileMeilAddress2
            End Get
            Set(value As String)
                strOMobileMeilAddress2 = value
            End Set
        End Property
        Public Property OOrderProcAutoFlg As Boolean
            Get
                Return bolOOrderProcAutoFlg
            End Get
            Set(value As Boolean)
                bolOOrderProcAutoFlg = value
            End Set
        End Property
        Public Property OOrderProcState As Integer
            Get
                Return intOOrderProcState
            End Get
            Set(value As Integer)
                intOOrderProcState = value
            End Set
        End Property
        Public Property OAMPUserID As String
            Get
                Return strOAMPUserID
            End Get
            Set(value As String)
                strOAMPUserID = value
            End Set
        End Property
        ''' <summary>
        ''' Same rule as MailPassWd: the setter keeps the stored form, the getter decrypts, and Save
        ''' writes the field unchanged. Whatever is assigned here must already be in the stored
        ''' form.
        ''' </summary>
        Public Property OAMPPassWd As String
            Get
                Return DecryptString(strOAMPPassWd)
            End Get
            Set(value As String)
                strOAMPPassWd = value
            End Set
        End Property

        Public Property AllLowPrice As Boolean
            Get
                Return bolAllLowPrice
            End Get
            Set(value As Boolean)
                bolAllLowPrice = value
            End Set
        End Property

        ''' <summary>
        ''' Three names refer to this one setting: the property isLimitRate, the field bolLimitRate
        ''' and the column LimitRateFlg. A rename has to keep Load's column lookup and Save's column
        ''' list in step.
        ''' </summary>
        Public Property isLimitRate As Boolean
            Get
                Return bolLimitRate
            End Get
            Set(value As Boolean)
                bolLimitRate = value
            End Set
        End Property
        ''' <summary>
        ''' The rate is stored and saved separately from isLimitRate. A rate entered while the flag
        ''' is False survives a Save and reload, and nothing in this class checks the flag before
        ''' returning it.
        ''' </summary>
        Public Property LimitRate As Integer
            Get
                Return intLimitRate
            End Get
            Set(value As Integer)
                intLimitRate = value
            End Set
        End Property
    End Class
End Namespace
