' Stand-in for System.Management (WMI is not available here, and Mono's System.Management throws
' on every call): the members that GlobalModule calls, answering its two queries from this machine.
Imports System.Collections
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' Runs a WQL query. Known: SELECT * FROM Win32_Share, answered from Samba's smb.conf (the file
''' that the environment variable SMB_CONF names, else /etc/samba/smb.conf), and SELECT * FROM
''' Win32_NetworkAdapterConfiguration WHERE IPEnabled = True, answered from this machine's adapters.
''' </summary>
Public Class ManagementObjectSearcher
    Implements IDisposable

    Private ReadOnly query As String

    Public Sub New(queryString As String)
        query = queryString
    End Sub

    Public Function [Get]() As ManagementObjectCollection
        If Regex.IsMatch(query, "\bFROM\s+Win32_Share\b", RegexOptions.IgnoreCase) Then
            Return New ManagementObjectCollection(Shares())
        ElseIf Regex.IsMatch(query, "\bFROM\s+Win32_NetworkAdapterConfiguration\s+WHERE\s+IPEnabled\s*=\s*True\b", RegexOptions.IgnoreCase) Then
            Return New ManagementObjectCollection(Adapters())
        End If
        Throw New NotSupportedException("WMI stand-in: query not supported: " & query)
    End Function

    ''' <summary>Each section of smb.conf but global, homes and printers is a share.</summary>
    Private Shared Function Shares() As IEnumerable(Of ManagementObject)
        Dim conf = If(Environment.GetEnvironmentVariable("SMB_CONF"), "/etc/samba/smb.conf")
        If Not IO.File.Exists(conf) Then Return New ManagementObject() {}
        Return IO.File.ReadAllLines(conf).
            Select(Function(line) Regex.Match(line, "^\s*\[([^\]]+)\]")).
            Where(Function(m) m.Success).
            Select(Function(m) m.Groups(1).Value.Trim()).
            Where(Function(name) Not {"global", "homes", "printers"}.Contains(name.ToLowerInvariant())).
            Select(Function(name) New ManagementObject(New Dictionary(Of String, Object) From {{"Name", name}})).
            ToList()
    End Function

    ''' <summary>Each adapter that is up and not loopback; IPAddress holds its IPv4, then IPv6 addresses.</summary>
    Private Shared Function Adapters() As IEnumerable(Of ManagementObject)
        Return NetworkInterface.GetAllNetworkInterfaces().
            Where(Function(nic) nic.OperationalStatus = OperationalStatus.Up AndAlso nic.NetworkInterfaceType <> NetworkInterfaceType.Loopback).
            Select(Function(nic) nic.GetIPProperties().UnicastAddresses.Select(Function(a) a.Address)).
            Select(Function(addresses) New ManagementObject(New Dictionary(Of String, Object) From {
                {"IPAddress", addresses.Where(Function(a) a.AddressFamily = AddressFamily.InterNetwork).
                    Concat(addresses.Where(Function(a) a.AddressFamily = AddressFamily.InterNetworkV6)).
                    Select(Function(a) a.ToString()).ToArray()}})).
            ToList()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
    End Sub

End Class

Public Class ManagementObjectCollection
    Implements IEnumerable

    Private ReadOnly items As IEnumerable(Of ManagementObject)

    Friend Sub New(items As IEnumerable(Of ManagementObject))
        Me.items = items
    End Sub

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return items.GetEnumerator()
    End Function

End Class

''' <summary>One answer of a query: its properties, on this machine.</summary>
Public Class ManagementObject

    Public ReadOnly Property Properties As PropertyDataCollection
    Public ReadOnly Property Path As New ManagementPath

    Friend Sub New(values As Dictionary(Of String, Object))
        Properties = New PropertyDataCollection(values)
    End Sub

    Public Function GetPropertyValue(propertyName As String) As Object
        Return Properties(propertyName).Value
    End Function

End Class

Public Class PropertyDataCollection

    Private ReadOnly values As Dictionary(Of String, Object)

    Friend Sub New(values As Dictionary(Of String, Object))
        Me.values = values
    End Sub

    Default Public ReadOnly Property Item(propertyName As String) As PropertyData
        Get
            Return New PropertyData(values(propertyName))
        End Get
    End Property

End Class

Public Class PropertyData

    Public ReadOnly Property Value As Object

    Friend Sub New(value As Object)
        Me.Value = value
    End Sub

End Class

''' <summary>Where an object lives: always this machine.</summary>
Public Class ManagementPath

    Public ReadOnly Property Server As String = Dns.GetHostName()

End Class
