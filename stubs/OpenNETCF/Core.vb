' Stands in for OpenNETCF.Win32.Core (GlobalMemoryStatus, MemoryStatus) (OpenNETCF Smart Device
' Framework): the system's memory figures.

Namespace OpenNETCF.Win32

    Public Class Core

        ''' <summary>
        ''' Memory figures in bytes; 0 where the system gives none.
        ''' </summary>
        Public Class MemoryStatus
            Public TotalPhysical As Long
            Public AvailablePhysical As Long
            Public TotalVirtual As Long
            Public AvailableVirtual As Long
        End Class

        ''' <summary>
        ''' On Linux from /proc/meminfo (virtual = the commit limit and what is left of it),
        ''' elsewhere from ComputerInfo. Never throws.
        ''' </summary>
        Public Shared Function GlobalMemoryStatus() As MemoryStatus
            Dim status As New MemoryStatus
            Try
                If IO.File.Exists("/proc/meminfo") Then
                    Dim kb As New Dictionary(Of String, Long)
                    For Each line As String In IO.File.ReadAllLines("/proc/meminfo")
                        Dim parts As String() = line.Split(":"c)
                        If parts.Length = 2 Then kb(parts(0).Trim) = Long.Parse(parts(1).Trim.Split(" "c)(0)) * 1024
                    Next
                    status.TotalPhysical = kb("MemTotal")
                    If kb.ContainsKey("MemAvailable") Then status.AvailablePhysical = kb("MemAvailable") Else status.AvailablePhysical = kb("MemFree")
                    status.TotalVirtual = kb("CommitLimit")
                    status.AvailableVirtual = Math.Max(0, kb("CommitLimit") - kb("Committed_AS"))
                Else
                    Dim info As New Global.Microsoft.VisualBasic.Devices.ComputerInfo
                    status.TotalPhysical = CLng(info.TotalPhysicalMemory)
                    status.AvailablePhysical = CLng(info.AvailablePhysicalMemory)
                    status.TotalVirtual = CLng(info.TotalVirtualMemory)
                    status.AvailableVirtual = CLng(info.AvailableVirtualMemory)
                End If
            Catch ex As Exception
            End Try
            Return status
        End Function

    End Class

End Namespace
