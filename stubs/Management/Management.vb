' Stand-in for WMI (System.Management), which Mono does not implement. Only the class that
' HSysInfo asks for, Win32_OperatingSystem, is answered, read from this machine: the OS name from
' /etc/os-release, the kernel version and build from the running kernel, and memory in KB from
' /proc/meminfo.
Imports System.Collections
Imports System.IO

Namespace System.Management

    Public Class ManagementClass
        Private ReadOnly _ClassName As String

        Public Sub New(ByVal path As String)
            _ClassName = path
        End Sub

        Public Function GetInstances() As ManagementObjectCollection
            Dim items As New List(Of ManagementObject)
            If String.Equals(_ClassName, "Win32_OperatingSystem", StringComparison.OrdinalIgnoreCase) Then
                items.Add(OperatingSystem())
            End If
            Return New ManagementObjectCollection(items)
        End Function

        Private Shared Function OperatingSystem() As ManagementObject
            Dim o As New ManagementObject
            Dim caption As String = Environment.OSVersion.Platform.ToString()
            If File.Exists("/etc/os-release") Then
                For Each line As String In File.ReadAllLines("/etc/os-release")
                    If line.StartsWith("PRETTY_NAME=") Then caption = line.Substring(12).Trim(""""c)
                Next
            End If
            Dim release As String = ReadFirstLine("/proc/sys/kernel/osrelease", Environment.OSVersion.Version.ToString())
            o("caption") = caption
            o("version") = release
            o("buildnumber") = ReadFirstLine("/proc/sys/kernel/version", "")
            Dim mem As Dictionary(Of String, Decimal) = MemInfo()
            ' Both sizes are stored as Decimal here, while real WMI gives these
            ' Win32_OperatingSystem properties as UInt64.
            o("TotalVisibleMemorySize") = mem("MemTotal")
            o("FreePhysicalMemory") = mem("MemAvailable")
            Return o
        End Function

        Private Shared Function ReadFirstLine(ByVal file As String, ByVal fallback As String) As String
            If IO.File.Exists(file) Then Return IO.File.ReadAllLines(file)(0).Trim()
            Return fallback
        End Function

        ' /proc/meminfo lines read "MemTotal:       16318412 kB".
        Private Shared Function MemInfo() As Dictionary(Of String, Decimal)
            Dim mem As New Dictionary(Of String, Decimal)
            mem("MemTotal") = 0
            mem("MemAvailable") = 0
            If File.Exists("/proc/meminfo") Then
                For Each line As String In File.ReadAllLines("/proc/meminfo")
                    Dim parts() As String = line.Split(New Char() {":"c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                    If parts.Length >= 2 Then mem(parts(0)) = Decimal.Parse(parts(1))
                Next
            End If
            Return mem
        End Function
    End Class

    Public Class ManagementObjectCollection
        Implements IEnumerable

        Private ReadOnly _Items As List(Of ManagementObject)

        Friend Sub New(ByVal items As List(Of ManagementObject))
            _Items = items
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _Items.GetEnumerator()
        End Function
    End Class

    Public Class ManagementObject
        Private ReadOnly _Properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(ByVal propertyName As String) As Object
            Get
                ' An unknown property name throws KeyNotFoundException here, where the real
                ' indexer throws ManagementException.
                Return _Properties(propertyName)
            End Get
            Friend Set(ByVal value As Object)
                _Properties(propertyName) = value
            End Set
        End Property
    End Class

End Namespace
