Option Strict On
Imports System.Collections.Concurrent
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Runtime.CompilerServices

Namespace Symeren
''' <summary>
''' The program's settings: one row per setting in the table [Parameters] ([Key], [Value], [A], [B], [C]),
''' keyed by the member name, its value in [A] (as the settings form's UpDateA writes it). Init() loads every row;
''' setting a member stores its row at once. Each member names its type and default once, in its getter.
''' </summary>
Public Class Parameters

    ' Per member name: the text of its [A] as Init read it, or the value the program set since.
    Private Shared ReadOnly Values As New ConcurrentDictionary(Of String, Object)

    ''' <summary>Reads the table [Parameters] into the members and copies the shipping fees into UtilSymeren.</summary>
    Public Shared Sub Init()
        ' Clearing first sends a key whose row was removed, or whose [A] became empty, back to its
        ' getter's default. It also drops values set since the last load, which Store had already
        ' written to the table.
        Values.Clear()
        Dim ds As DataSet = UtilSymeren.ReadDB("Select * From [Parameters]", "[Parameters]")
        ' A Nothing result, or one with no table, leaves the cache empty, so every member reads
        ' its default and the copies below get default fees.
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            For Each row As DataRow In ds.Tables(0).Rows
                ' Rows with no key, a null [A] or an empty [A] are skipped, so the member keeps
                ' its getter's default. For example, PickingIndex then reads 連番 rather than an
                ' empty string.
                If IsDBNull(row("Key")) OrElse IsDBNull(row("A")) Then Continue For
                If CStr(row("A")) = "" Then Continue For
                ' Values are cached as raw text and parsed only when a getter reads them. A later
                ' row with the same [Key] replaces an earlier one. The dictionary lookup is
                ' case-sensitive, so [Key] must match the property name exactly.
                Values(CStr(row("Key"))) = CStr(row("A"))
            Next
        End If
        ' These getters run after the load, so each copy holds the table value or the default,
        ' e.g. 257 for SouryouBook when its row is missing. The setters below do not touch
        ' UtilSymeren, so these copies change only when Init runs again.
        UtilSymeren.SouryouBook = SouryouBook
        UtilSymeren.SouryouMusic = SouryouMusic
        UtilSymeren.SouryouDVD = SouryouDVD
        UtilSymeren.SouryouVideo = SouryouVideo
        UtilSymeren.SouryouOther = SouryouOther
        UtilSymeren.FBAOrderTimeout = FBAOrderTimeout
    End Sub

    ' The member's value: the default while Init found no usable [A] and nothing set it, else the set value or
    ' the parsed text.
    Private Shared Function Read(Of T)(key As String, def As T, parse As Func(Of String, T, T)) As T
        ' There are three cases. An absent key returns def. A boxed value of type T, which is what
        ' Store keeps, is returned as is. Anything else is treated as text and handed to parse,
        ' which falls back to def.
        Dim v As Object = Nothing
        If Not Values.TryGetValue(key, v) Then Return def
        ' Text loaded by Init is already a String, so Str members return it without calling ToStr.
        ' A Nothing set through a setter fails this test and reaches parse as Nothing, so a String
        ' member set to Nothing reads Nothing, not its default, until the next Init.
        If TypeOf v Is T Then Return DirectCast(v, T)
        Return parse(CStr(v), def)
    End Function
    ''' <summary>
    ''' CallerMemberName fills key with the calling property's name, so the property name is the
    ''' [Key] text. Renaming a property loses the link to its stored row, and it then reads its
    ''' default.
    ''' </summary>
    Private Shared Function Str(def As String, <CallerMemberName> Optional key As String = "") As String
        Return Read(key, def, AddressOf ToStr)
    End Function
    ''' <summary>
    ''' Parsing goes through Double, so text such as 12.0 or 1e2 still yields an Integer; see ToInt.
    ''' </summary>
    Private Shared Function Int(def As Integer, <CallerMemberName> Optional key As String = "") As Integer
        Return Read(key, def, AddressOf ToInt)
    End Function
    ''' <summary>
    ''' The only reader for Long. It parses without going through Double, so large numbers keep
    ''' every digit.
    ''' </summary>
    Private Shared Function Lng(def As Long, <CallerMemberName> Optional key As String = "") As Long
        Return Read(key, def, AddressOf ToLng)
    End Function
    Private Shared Function Dbl(def As Double, <CallerMemberName> Optional key As String = "") As Double
        Return Read(key, def, AddressOf ToDbl)
    End Function
    Private Shared Function Bool(def As Boolean, <CallerMemberName> Optional key As String = "") As Boolean
        Return Read(key, def, AddressOf ToBool)
    End Function
    Private Shared Function Dat(def As Date, <CallerMemberName> Optional key As String = "") As Date
        Return Read(key, def, AddressOf ToDate)
    End Function

    ' Sets the member and stores it at once.
    Private Shared Sub Store(value As Object, <CallerMemberName> Optional key As String = "")
        ' The cache is updated before saving, so the new value is read back even when Save fails
        ' and only logs. It lasts in memory until the next Init reloads the table.
        Values(key) = value
        Save(key, value)
    End Sub

    ''' <summary>
    ''' String members keep [A] exactly as stored, with no trimming or conversion.
    ''' </summary>
    Private Shared Function ToStr(a As String, def As String) As String
        Return a
    End Function
    ''' <summary>
    ''' Parses as Double with NumberStyles.Any and the invariant culture, then converts with CInt,
    ''' which rounds halves to even. So 2.5 gives 2, 3.5 gives 4, 1,234 gives 1234 and (5) gives -5.
    ''' Text that does not parse returns def.
    ''' </summary>
    Private Shared Function ToInt(a As String, def As Integer) As Integer
        Dim v As Double
        If Double.TryParse(a, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return CInt(v)
        Return def
    End Function
    ''' <summary>
    ''' Parsing Long directly keeps integers beyond Double's exact range. Text with a non-zero
    ''' fraction, such as 12.5, fails and returns def.
    ''' </summary>
    Private Shared Function ToLng(a As String, def As Long) As Long
        Dim v As Long
        If Long.TryParse(a, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return v
        Return def
    End Function
    ''' <summary>
    ''' The invariant culture makes the period the decimal mark, so 0.85 gives 0.85. In 0,85 the
    ''' comma is read as a group separator, so the result is 85.
    ''' </summary>
    Private Shared Function ToDbl(a As String, def As Double) As Double
        Dim v As Double
        If Double.TryParse(a, NumberStyles.Any, CultureInfo.InvariantCulture, v) Then Return v
        Return def
    End Function
    ''' <summary>
    ''' Accepts True or False in any letter case first. Otherwise any number under the current
    ''' culture counts, nonzero as True: 1 and -1 give True, 0 gives False. Anything else returns
    ''' def.
    ''' </summary>
    Private Shared Function ToBool(a As String, def As Boolean) As Boolean
        Dim v As Boolean
        If Boolean.TryParse(a, v) Then Return v
        Dim n As Double
        If Double.TryParse(a, n) Then Return n <> 0
        Return def
    End Function
    ''' <summary>
    ''' Tries the exact layout that Save writes first, then a general parse under the current
    ''' culture for text written another way. If both fail, it returns def.
    ''' </summary>
    Private Shared Function ToDate(a As String, def As Date) As Date
        Dim v As Date
        If Date.TryParseExact(a, DateFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, v) Then Return v
        If Date.TryParse(a, v) Then Return v
        Return def
    End Function

    ''' <summary>
    ''' Shared by Save and ToDate so that a stored Date round-trips through its text. HH makes the
    ''' time 24-hour, and fractions of a second are not kept.
    ''' </summary>
    Private Const DateFormat As String = "yyyy/MM/dd HH:mm:ss"

    ' Writes one setting into column [A] of its row, adding the row when it is not there yet.
    Private Shared Sub Save(key As String, value As Object)
        Dim text As String
        ' Dates get the fixed layout so that ToDate's exact parse reads them back. Other values
        ' use invariant text, so 0.5 is stored with a period and Booleans as True or False, which
        ' ToBool accepts. Nothing becomes an empty [A], which Init skips, so the default returns
        ' after a reload.
        If TypeOf value Is Date Then
            text = DirectCast(value, Date).ToString(DateFormat, CultureInfo.InvariantCulture)
        Else
            text = Convert.ToString(value, CultureInfo.InvariantCulture)
        End If
        Try
            ' Locking UtilSymeren.objLock serializes this with any other code that locks the same
            ' object around the shared connection.
            SyncLock UtilSymeren.objLock
                Dim con As OleDbConnection = UtilSymeren.myConnection
                ' The connection is opened only if it was closed, and the Finally closes it only
                ' in that case, even on error. This leaves its state as it was found.
                Dim wasOpen As Boolean = con.State = ConnectionState.Open
                If Not wasOpen Then con.Open()
                Try
                    ' OleDb binds parameters by position to the ? marks, not by name. The
                    ' AddWithValue order must therefore follow the marks: value then key here, key
                    ' then value in the INSERT.
                    Using cmd As New OleDbCommand("UPDATE [Parameters] SET [A] = ? WHERE [Key] = ?", con)
                        cmd.Parameters.AddWithValue("A", text)
                        cmd.Parameters.AddWithValue("Key", key)
                        ' Zero rows updated means no row has this key yet. One is then inserted
                        ' with empty [Value], [B] and [C], reusing the same command after clearing
                        ' its parameters.
                        If cmd.ExecuteNonQuery() = 0 Then
                            cmd.CommandText = "INSERT INTO [Parameters] ([Key], [Value], [A], [B], [C]) VALUES (?, '', ?, '', '')"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("Key", key)
                            cmd.Parameters.AddWithValue("A", text)
                            cmd.ExecuteNonQuery()
                        End If
                    End Using
                Finally
                    If Not wasOpen Then con.Close()
                End Try
            End SyncLock
        Catch ex As Exception
            ' Any failure, including one while opening, is logged with the key and swallowed. The
            ' setter therefore does not throw on storage errors, and the cached value stays.
            UtilSymeren.ErrorLog("設定の保存に失敗しました。[" & key & "] " & ex.Message, False)
        End Try
    End Sub

    ''' <summary>
    ''' Integer members share one pattern. Int(0) looks up the key AMP in the cache and parses its
    ''' text through ToInt. It falls back to 0 when no row exists or the text does not parse, and
    ''' the setter saves at once.
    ''' </summary>
    Public Shared Property AMP As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Double member read through ToDbl: text 2.5 reads as 2.5, text 3 as 3.0, and text that fails
    ''' to parse as 0.
    ''' </summary>
    Public Shared Property AmazonCartPercent As Double
        Get
            Return Dbl(0)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member: text 100.4 reads as 100, and so does 100.5, because CInt rounds halves to
    ''' the even neighbour.
    ''' </summary>
    Public Shared Property AmazonCartYen As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member. A row holding (3) reads as -3, since NumberStyles.Any accepts parentheses as
    ''' a minus sign.
    ''' </summary>
    Public Shared Property AmazonIgnore As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member defaulting to 0. Its setter calls Store from inside this property, so the row
    ''' written is keyed BoosterLevel.
    ''' </summary>
    Public Shared Property BoosterLevel As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' String members return [A] through ToStr unchanged. An empty stored string and a missing row
    ''' both read as the default empty string, because Init skips empty [A].
    ''' </summary>
    Public Shared Property CategoryList As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property CheckID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Each CommentN member is its own row keyed by its own name, so Comment1 and Comment10 never
    ''' share a cache entry.
    ''' </summary>
    Public Shared Property Comment1 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment10 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment2 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment3 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment4 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment5 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment6 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment7 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment8 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Comment9 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Boolean member. Save stores True or False, and ToBool also reads 1 as True and 0 as False,
    ''' so numeric rows parse too.
    ''' </summary>
    Public Shared Property DangerousFeed As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member. A row holding 12.0 reads as 12, because the text is parsed as Double before
    ''' CInt.
    ''' </summary>
    Public Shared Property DataGridFontSize As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property DeadlineMonthCompetitivePricing As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' String member. Set to Nothing, it returns Nothing until the next Init. After that, the empty
    ''' row written by Save brings back the empty default.
    ''' </summary>
    Public Shared Property ErrorID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ExcuteUploadFlag As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property FBACategoryList As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Dat(Nothing) passes Date's default value, Date.MinValue, so a missing or unparseable row
    ''' reads as that value.
    ''' </summary>
    Public Shared Property FBAEndDate As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member defaulting to 0. That default is also returned when the text fails to parse,
    ''' e.g. abc.
    ''' </summary>
    Public Shared Property FBALowPrice As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' String member. ToStr applies no trimming or conversion, so any line breaks in [A] come back
    ''' as they were read.
    ''' </summary>
    Public Shared Property FBAOrderMailBody As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property FBAOrderMailTitle As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 10 rather than 0. Init copies this value into UtilSymeren.FBAOrderTimeout, so a
    ''' change made through this setter reaches that copy only at the next Init.
    ''' </summary>
    Public Shared Property FBAOrderTimeout As Integer
        Get
            Return Int(10)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Date member. The setter's exact value is served from the cache until the next Init. After a
    ''' reload, the saved yyyy/MM/dd HH:mm:ss text drops any fraction of a second.
    ''' </summary>
    Public Shared Property FBA_MWSUpdateTimeDataTorikomi As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Date member. Text in another layout still reads if Date.TryParse accepts it under the
    ''' current culture; otherwise it reads Date.MinValue.
    ''' </summary>
    Public Shared Property FBA_MWSUpdateTimePriceChange As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    Public Shared Property FristID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member. Text 1e3 reads as 1000, because NumberStyles.Any allows an exponent.
    ''' </summary>
    Public Shared Property HightEvaluationLimit As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Kept as a String member, so its text is returned unparsed and ToDate is not applied to it.
    ''' </summary>
    Public Shared Property ImportBaseDate As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property Jinken As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Double member. A value set through the setter sits boxed as Double in the cache and is
    ''' returned without reparsing, so 0.1 reads back exactly as set.
    ''' </summary>
    Public Shared Property KaPercent As Double
        Get
            Return Dbl(0)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    Public Shared Property KaYen As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property Keitai As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property Kompo As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property Kotu As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property LastCompDate As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    Public Shared Property LastOrderID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Date member defaulting to Date.MinValue. Save writes it with the invariant culture, so the
    ''' stored text does not depend on the machine's date settings.
    ''' </summary>
    Public Shared Property LastOrderTime As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' The only Long member. ToLng parses it directly rather than through Double, so a value above
    ''' 2^53 keeps its last digits.
    ''' </summary>
    Public Shared Property LastReportID As Long
        Get
            Return Lng(0)
        End Get
        Set(value As Long)
            Store(value)
        End Set
    End Property
    Public Shared Property LowRatingLimit As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property MWSAuthToken As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property MarketPlacePrimeLowPrice As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property MarketPlacePrimeShipGroup As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property MonthlyReportFirstDay As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    Public Shared Property NetWorkFolder As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Double member. Text 1,5 reads as 15, not 1.5, because the invariant comma is a group
    ''' separator.
    ''' </summary>
    Public Shared Property NewCartPercent As Double
        Get
            Return Dbl(0)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    Public Shared Property NewCartYen As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property NewCompare As Double
        Get
            Return Dbl(0)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    Public Shared Property Nohinsho As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member. Text -5 reads as -5, since ToInt accepts a leading sign.
    ''' </summary>
    Public Shared Property NohinshoMarginLeft As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property NohinshoMarginTop As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property NohinshoSize As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property NohinshoType As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member keyed NotFBAOnly. It is stored apart from the Boolean isNotFBAOnly, so the
    ''' two can hold different values.
    ''' </summary>
    Public Shared Property NotFBAOnly As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property OrderMailTitle As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property PasswordID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' The only String member with a non-empty default. With no row or an empty [A], it reads 連番.
    ''' </summary>
    Public Shared Property PickingIndex As String
        Get
            Return Str("連番")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property PickingTanaWidth As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to -1 rather than 0, returned whenever the table has no usable row for it. A stored
    ''' 0 reads as 0.
    ''' </summary>
    Public Shared Property PopPort As Integer
        Get
            Return Int(-1)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property PopUseSsl As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property PriceChangeBounds As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property QuatetiaMailAddress As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property QuatetiaMailPassword As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property QuatetiaMessageID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Unlike PopPort, its default is 0, so an unset value reads as 0.
    ''' </summary>
    Public Shared Property QuatetiaPopPort As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property QuatetiaPopServer As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property QuatetiaPopUseSsl As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Date member. Set through the setter, it is saved as yyyy/MM/dd HH:mm:ss text, which ToDate's
    ''' exact parse reads back at the next Init.
    ''' </summary>
    Public Shared Property QuatetiaReceivedDate As Date
        Get
            Return Dat(Nothing)
        End Get
        Set(value As Date)
            Store(value)
        End Set
    End Property
    Public Shared Property Ryosyusyo As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SKUpost As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SKUpre As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SKUprefix As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SKUprefixFBA As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SaitekikaFbaUpdateFlag As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property SaitekikaKankaku As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property SellerID As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroBounds As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroComment As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBAComment As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBAHojoComment As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBAJogenKakaku As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBAKagenKakaku As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBAKaigaiHassou As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBAPointNum As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroFBASiireKingaku As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroHaisouryou As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroHojoComment As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroJogenKakaku As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroKagenKakaku As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroKaigaiHassou As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroPointNum As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroSGIs As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 1 rather than 0. Text 0.9 reads as 0.9, and a missing row or text that fails to
    ''' parse gives 1.
    ''' </summary>
    Public Shared Property SelvotroSaiyasuneRate As Double
        Get
            Return Dbl(1)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroShipGroup As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SelvotroSiireKingaku As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Same default of 1 as SelvotroSaiyasuneRate, but under its own key, so the two rates are
    ''' stored and read independently.
    ''' </summary>
    Public Shared Property SelvotroSinpinRate As Double
        Get
            Return Dbl(1)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' ShipCompany, ShipCompany2 and ShipCompany3 are three separate rows keyed by their names, and
    ''' each defaults to empty.
    ''' </summary>
    Public Shared Property ShipCompany As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShipCompany2 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShipCompany3 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShipGroup As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShipMethod As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShipMethod2 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShipMethod3 As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property ShippingMailTitle As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Boolean member. Text such as yes is neither a Boolean nor a number, so it reads as the
    ''' default False.
    ''' </summary>
    Public Shared Property SmtpUseSsl As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property Sonota As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0. Unlike the SouryouBook group, Init does not copy it into UtilSymeren.
    ''' </summary>
    Public Shared Property Souryou As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 257. Init copies it to UtilSymeren.SouryouBook, and that copy keeps the value of
    ''' the last Init even after this setter runs.
    ''' </summary>
    Public Shared Property SouryouBook As Integer
        Get
            Return Int(257)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 350, the same as SouryouMusic. Init copies it to UtilSymeren.SouryouDVD.
    ''' </summary>
    Public Shared Property SouryouDVD As Integer
        Get
            Return Int(350)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property SouryouMusic As Integer
        Get
            Return Int(350)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 340 and is copied to UtilSymeren.SouryouOther by Init.
    ''' </summary>
    Public Shared Property SouryouOther As Integer
        Get
            Return Int(340)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 391 and is copied to UtilSymeren.SouryouVideo by Init.
    ''' </summary>
    Public Shared Property SouryouVideo As Integer
        Get
            Return Int(391)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property SpApiOAuthFlag As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property SpApiRefreshToken As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property StartPGVersion As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SupplierDeclaredDGHZRegulation As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SyuppinLimit As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SyuppinLimitList As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property SyuppinShipGroup As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member, stored separately from the Boolean isTeikiReport, so each has its own row
    ''' and default.
    ''' </summary>
    Public Shared Property TeikiReport As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0. Its key differs from FBAOrderTimeout, so the two live in separate rows.
    ''' </summary>
    Public Shared Property TimeOut As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property Tool As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property UnderPriceSiire As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member. Text 50% does not parse, because NumberStyles.Any does not allow a percent
    ''' sign, so it reads as 0.
    ''' </summary>
    Public Shared Property UpConditionOnlyPercent As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property UsedCartPercent As Double
        Get
            Return Dbl(0)
        End Get
        Set(value As Double)
            Store(value)
        End Set
    End Property
    Public Shared Property UsedCartYen As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member keyed UserID. The cache lookup is case-sensitive, so a row keyed userid is
    ''' not found and 0 is returned.
    ''' </summary>
    Public Shared Property UserID As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property Version As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Boolean member whose row key is the literal name bolA, as CallerMemberName supplies it.
    ''' </summary>
    Public Shared Property bolA As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property bolB As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property bolBeforePOP As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property bolC As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property bolD As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property bolE As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Integer member whose row key is intB. It defaults to 0 like most Integer members here.
    ''' </summary>
    Public Shared Property intB As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    Public Shared Property intC As Integer
        Get
            Return Int(0)
        End Get
        Set(value As Integer)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Boolean member stored in its own row, apart from the Double AmazonCartPercent.
    ''' </summary>
    Public Shared Property isAmazonCartPercent As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isAmazonCartYen As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isBigShop As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isCartNotPriceChange As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isDeliveryCompanyAdded As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isDownConditionOnly As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isFBALowPrice As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isFBAOnly As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isFBA_MWSUpdateClear As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isHighUnderLimitNoIgnore As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isHoboSinpinNotPriceChange As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isKaYen As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isLabelPhonePrint As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isLowRating As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isMWS As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isMinumumCheckIntervalChanged As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isNewCartPercent As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isNewCartYen As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Boolean member. A row whose [A] is empty is skipped by Init, so it reads False.
    ''' </summary>
    Public Shared Property isNotCOD As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isNotCVS As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isNotFBAOnly As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isQuatetiaCsv As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isRemoveUsed As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isRyosyusyo As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isSKUSort As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isSPAPI As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isSelvotroAutoTuika As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isSelvotroZenkaku As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isSinpinNotPriceChange As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isSuspendedAdded As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Boolean member. Its setter stores a boxed Boolean that later reads return directly, until
    ''' Init replaces it with the saved text.
    ''' </summary>
    Public Shared Property isTeikiReport As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isTestNotPass As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isUnderPriceSiire As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isUpConditionOnly As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isUsedCartPercent As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property isUsedCartYen As Boolean
        Get
            Return Bool(False)
        End Get
        Set(value As Boolean)
            Store(value)
        End Set
    End Property
    Public Shared Property strA As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property strB As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    Public Shared Property strC As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
    ''' <summary>
    ''' Like every setter here, this one writes its row at once through Store, so a change persists
    ''' without a separate save step.
    ''' </summary>
    Public Shared Property strD As String
        Get
            Return Str("")
        End Get
        Set(value As String)
            Store(value)
        End Set
    End Property
End Class
End Namespace
