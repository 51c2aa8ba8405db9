' Stand-in for WMI (System.Management), a Windows service that can't be had here: VeldeRo
' references this weak-named assembly in place of the framework's. It answers the two queries
' GeneraterSN makes from this machine's /proc files; any other query gives no objects.

Public Class ManagementObject
    Inherits Dictionary(Of String, Object)
End Class

Public Class ManagementObjectSearcher
    Private ReadOnly Query As String

    Public Sub New(ByVal queryString As String)
        Query = queryString
    End Sub

    Public Function [Get]() As List(Of ManagementObject)
        Dim found As New List(Of ManagementObject)
        Dim obj As New ManagementObject
        Select Case Query.Split(" "c).Last().ToLowerInvariant()
            Case "win32_processor"
                ' The first processor's identification: x86 family, model and stepping, or Arm's implementer, variant, part and revision.
                Dim id As String = ""
                For Each line In File.ReadLines("/proc/cpuinfo").TakeWhile(Function(l) l.Trim() <> "")
                    Dim pair = line.Split(":"c)
                    Select Case pair(0).Trim()
                        Case "cpu family", "model", "stepping", "CPU implementer", "CPU variant", "CPU part", "CPU revision"
                            Dim text = pair(1).Trim()
                            id &= If(text.StartsWith("0x"), Convert.ToInt32(text, 16), CInt(text)).ToString("X2")
                    End Select
                Next
                obj("ProcessorId") = id
            Case "win32_computersystem"
                Dim kB = File.ReadLines("/proc/meminfo").First(Function(l) l.StartsWith("MemTotal:")).Split(" "c).Where(Function(w) w <> "")(1)
                obj("TotalPhysicalMemory") = CULng(kB) * 1024UL
            Case Else
                Return found
        End Select
        found.Add(obj)
        Return found
    End Function
End Class
