' Stand-in for System.Management (WMI), which Mono does not implement: the few WMI classes the
' program reads, answered from this machine. Win32_LogicalDisk's VolumeSerialNumber (the key the
' licence check and the TempSKU rows use) is the system file system's id (statfs f_fsid, as
' `stat -f -c %i /` prints it), low 8 hex digits like a Windows volume serial; Win32_Processor and
' Win32_OperatingSystem come from /proc and the runtime. A property this machine lacks is Nothing.
Imports System.Collections
Imports System.IO
Imports System.Text.RegularExpressions

Namespace System.Management

    Public Class PropertyData
        Friend Sub New(name As String, value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
        Public ReadOnly Property Name As String
        Public Property Value As Object
    End Class

    ''' <summary>The fixed items of a collection that WMI hands back, and their number.</summary>
    Public MustInherit Class WmiItems(Of T)
        Protected ReadOnly _items As List(Of T)

        Friend Sub New(items As List(Of T))
            _items = items
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property
    End Class

    Public Class PropertyDataCollection
        Inherits WmiItems(Of PropertyData)
        Implements IEnumerable

        Friend Sub New(items As List(Of PropertyData))
            MyBase.New(items)
        End Sub

        Default Public ReadOnly Property Item(propertyName As String) As PropertyData
            Get
                ' An unknown property name gives Nothing in this stub, unlike System.Management,
                ' which throws a ManagementException (not found); the indexer of ManagementObject
                ' below relies on this to read Nothing and to ignore a set.
                Return _items.Find(Function(p) String.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public Function GetEnumerator() As PropertyDataEnumerator
            Return New PropertyDataEnumerator(_items)
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function

        Public Class PropertyDataEnumerator
            Implements IEnumerator

            Private ReadOnly _items As List(Of PropertyData)
            Private _index As Integer = -1

            Friend Sub New(items As List(Of PropertyData))
                _items = items
            End Sub

            Public ReadOnly Property Current As PropertyData
                Get
                    Return _items(_index)
                End Get
            End Property

            Private ReadOnly Property Current1 As Object Implements IEnumerator.Current
                Get
                    Return Current
                End Get
            End Property

            Public Function MoveNext() As Boolean Implements IEnumerator.MoveNext
                _index += 1
                Return _index < _items.Count
            End Function

            Public Sub Reset() Implements IEnumerator.Reset
                _index = -1
            End Sub
        End Class
    End Class

    Public Class ManagementObject
        Implements IDisposable

        Private ReadOnly _properties As PropertyDataCollection

        ''' <summary>An instance by its path, e.g. Win32_LogicalDisk.DeviceID="C:".</summary>
        Public Sub New(path As String)
            ' Only the class name before the first non-word character is read, so the key part of
            ' the path (DeviceID="C:" and the like) is ignored, whereas System.Management binds to
            ' the one instance that key names.
            Dim m As Match = Regex.Match(path, "^\s*(\w+)")
            _properties = New PropertyDataCollection(Wmi.Instance(If(m.Success, m.Groups(1).Value, path)))
        End Sub

        Friend Sub New(items As List(Of PropertyData))
            _properties = New PropertyDataCollection(items)
        End Sub

        Public ReadOnly Property Properties As PropertyDataCollection
            Get
                Return _properties
            End Get
        End Property

        Default Public Property Item(propertyName As String) As Object
            Get
                Dim p As PropertyData = _properties(propertyName)
                Return If(p Is Nothing, Nothing, p.Value)
            End Get
            Set(value As Object)
                Dim p As PropertyData = _properties(propertyName)
                If p IsNot Nothing Then p.Value = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectCollection
        Inherits WmiItems(Of ManagementObject)
        Implements IEnumerable, IDisposable

        Friend Sub New(items As List(Of ManagementObject))
            MyBase.New(items)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementClass
        Implements IDisposable

        Private ReadOnly _className As String

        Public Sub New(path As String)
            _className = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            ' Always exactly one instance, built from Wmi.Instance, whereas System.Management
            ' enumerates every instance of the class (each logical disk, each processor); an
            ' unknown class gives one object with no properties instead of an invalid-class error.
            Return New ManagementObjectCollection(New List(Of ManagementObject) From {New ManagementObject(Wmi.Instance(_className))})
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class ManagementObjectSearcher
        Implements IDisposable

        Private ReadOnly _query As String

        Public Sub New(queryString As String)
            _query = queryString
        End Sub

        ''' <summary>Runs "SELECT * FROM class": one instance of the class.</summary>
        Public Function [Get]() As ManagementObjectCollection
            ' Only the class after FROM is read; a WHERE clause or a column list is ignored,
            ' unlike WQL in System.Management, and a query with no FROM gives an empty class name,
            ' which yields one object with no properties instead of an invalid-query error.
            Dim m As Match = Regex.Match(_query, "\bFROM\s+(\w+)", RegexOptions.IgnoreCase)
            Return New ManagementObjectCollection(New List(Of ManagementObject) From {New ManagementObject(Wmi.Instance(m.Groups(1).Value))})
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Friend NotInheritable Class Wmi

        Private Sub New()
        End Sub

        Private Shared _volumeSerial As String

        Friend Shared Function Instance(className As String) As List(Of PropertyData)
            Dim list As New List(Of PropertyData)
            Select Case className.ToLowerInvariant()
                Case "win32_logicaldisk"
                    Dim root As New DriveInfo(Path.GetPathRoot(Environment.SystemDirectory & "/"))
                    list.Add(New PropertyData("DeviceID", "C:"))
                    list.Add(New PropertyData("FileSystem", root.DriveFormat))
                    list.Add(New PropertyData("Size", CULng(root.TotalSize)))
                    list.Add(New PropertyData("FreeSpace", CULng(root.TotalFreeSpace)))
                    list.Add(New PropertyData("VolumeSerialNumber", VolumeSerial()))
                Case "win32_processor"
                    list.Add(New PropertyData("Name", ProcField("/proc/cpuinfo", "model name")))
                    list.Add(New PropertyData("NumberOfLogicalProcessors", CUInt(Environment.ProcessorCount)))
                Case "win32_operatingsystem"
                    Dim name As String = OsName()
                    list.Add(New PropertyData("Name", name))
                    list.Add(New PropertyData("Caption", name))
                    list.Add(New PropertyData("Version", Environment.OSVersion.Version.ToString()))
                    list.Add(New PropertyData("BuildNumber", CStr(Environment.OSVersion.Version.Build)))
                    list.Add(New PropertyData("Locale", Globalization.CultureInfo.CurrentCulture.LCID.ToString("X4")))
                    list.Add(New PropertyData("OSLanguage", CUInt(Globalization.CultureInfo.CurrentUICulture.LCID)))
                    list.Add(New PropertyData("SystemDrive", "C:"))
                    Dim total As String = ProcField("/proc/meminfo", "MemTotal")
                    Dim free As String = ProcField("/proc/meminfo", "MemAvailable")
                    If total IsNot Nothing Then list.Add(New PropertyData("TotalVisibleMemorySize", CULng(Val(total))))
                    If free IsNot Nothing Then list.Add(New PropertyData("FreePhysicalMemory", CULng(Val(free))))
            End Select
            Return list
        End Function

        ''' <summary>The system file system's id, 8 hex digits (statfs f_fsid through `stat -f`).</summary>
        Private Shared Function VolumeSerial() As String
            If _volumeSerial IsNot Nothing Then Return _volumeSerial
            Dim id As String = ""
            Try
                Dim psi As New ProcessStartInfo("stat", "-f -c %i /") With {.UseShellExecute = False, .RedirectStandardOutput = True, .CreateNoWindow = True}
                Using p As Process = Process.Start(psi)
                    id = p.StandardOutput.ReadToEnd().Trim()
                    p.WaitForExit()
                End Using
            Catch ex As ComponentModel.Win32Exception
            End Try
            If Not Regex.IsMatch(id, "^[0-9a-fA-F]+$") Then Return Nothing
            id = id.PadLeft(8, "0"c)
            _volumeSerial = id.Substring(id.Length - 8).ToUpperInvariant()
            Return _volumeSerial
        End Function

        Private Shared Function ProcField(file As String, key As String) As String
            If Not IO.File.Exists(file) Then Return Nothing
            For Each line As String In IO.File.ReadAllLines(file)
                Dim colon As Integer = line.IndexOf(":"c)
                If colon > 0 AndAlso line.Substring(0, colon).Trim() = key Then Return line.Substring(colon + 1).Trim()
            Next
            Return Nothing
        End Function

        Private Shared Function OsName() As String
            If IO.File.Exists("/etc/os-release") Then
                For Each line As String In IO.File.ReadAllLines("/etc/os-release")
                    If line.StartsWith("PRETTY_NAME=") Then Return line.Substring(12).Trim(""""c)
                Next
            End If
            Return Environment.OSVersion.VersionString
        End Function
    End Class

End Namespace
