' Stand-in for Windows' WMI (System.Management), which Mono lacks: it answers the two
' queries that FileToImage makes, Win32_Processor and Win32_ComputerSystem, from this
' machine's /proc/cpuinfo and /proc/meminfo.
Public Class ManagementObjectSearcher
    Private ReadOnly query As String

    Public Sub New(ByVal queryString As String)
        query = queryString
    End Sub

    Public Function [Get]() As ManagementObject()
        If query.IndexOf("Win32_Processor", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return {New ManagementObject("ProcessorId", ProcessorId())}
        ElseIf query.IndexOf("Win32_ComputerSystem", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Return {New ManagementObject("TotalPhysicalMemory", CULng(Field("/proc/meminfo", "MemTotal").Split(" "c)(0)) * 1024UL)}
        End If
        Return {}
    End Function

    ' The first processor's family, model and stepping (on Arm its implementer, variant, part
    ' and revision), each in hex, one after the other, padded to 16 digits.
    Private Shared Function ProcessorId() As String
        Dim keys As String() = {"cpu family", "model", "stepping"}
        If Field("/proc/cpuinfo", "CPU implementer") IsNot Nothing Then keys = {"CPU implementer", "CPU variant", "CPU part", "CPU revision"}
        Dim id As String = ""
        For Each key As String In keys
            Dim value As String = Field("/proc/cpuinfo", key)
            id &= If(value.StartsWith("0x"), Convert.ToInt64(value, 16), CLng(value)).ToString("X")
        Next
        Return id.PadLeft(16, "0"c)
    End Function

    ' The value of the first "key : value" line of file that has key, or Nothing.
    Private Shared Function Field(ByVal file As String, ByVal key As String) As String
        For Each line As String In IO.File.ReadLines(file)
            Dim colon As Integer = line.IndexOf(":"c)
            If colon > 0 AndAlso line.Substring(0, colon).Trim() = key Then Return line.Substring(colon + 1).Trim()
        Next
        Return Nothing
    End Function
End Class

Public Class ManagementObject
    Private ReadOnly properties As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Friend Sub New(ByVal name As String, ByVal value As Object)
        properties(name) = value
    End Sub

    Default Public ReadOnly Property Item(ByVal propertyName As String) As Object
        Get
            Return properties(propertyName)
        End Get
    End Property
End Class
