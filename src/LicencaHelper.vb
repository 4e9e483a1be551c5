Imports System.Management

''' <summary>
''' This machine's identifiers for the licence query (WDdllv04.racunanje_bc1, GetDriveSerialNumber).
''' They are read through WMI; where WMI is missing (Mono on Linux) stable values of the system are
''' used instead.
''' </summary>
Public Class LicencaHelper

    ''' <summary>
    ''' The processor id; without WMI the machine id of /etc/machine-id, else the machine name.
    ''' </summary>
    Public Shared Function SerijskiBroj() As String
        Dim broj As String = ""
        Try
            broj = WMI_podatak("SELECT ProcessorId FROM Win32_Processor", "ProcessorId")
        Catch
        End Try
        If broj = "" AndAlso IO.File.Exists("/etc/machine-id") Then broj = IO.File.ReadAllText("/etc/machine-id").Trim
        If broj = "" Then broj = Environment.MachineName
        Return broj
    End Function

    ''' <summary>
    ''' The volume serial number of the system drive; without WMI the root drive's format and size.
    ''' </summary>
    Public Shared Function RegistracijskiBroj() As String
        Dim broj As String = ""
        Try
            broj = WMI_podatak("SELECT VolumeSerialNumber FROM Win32_LogicalDisk WHERE DeviceID='" & Environment.GetEnvironmentVariable("SystemDrive") & "'", "VolumeSerialNumber")
        Catch
        End Try
        If broj = "" Then
            Dim disk As New IO.DriveInfo("/")
            broj = disk.DriveFormat & "-" & Hex(disk.TotalSize)
        End If
        Return broj
    End Function

    ' Kept apart (and not inlined) so that a missing System.Management is caught by the callers' Try.
    <System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Private Shared Function WMI_podatak(upit As String, svojstvo As String) As String
        For Each mo As ManagementObject In New ManagementObjectSearcher(upit).Get()
            Return Trim(CStr(mo(svojstvo)))
        Next
        Return ""
    End Function
End Class
