' Checks whether a removable drive with a given serial number is plugged in. Both shared functions
' walk every removable drive except A:, get each drive's serial through GetSerialNumber, and
' compare it with the argument. The argument is either a single serial or a ';'-separated list.
' USBinformacija returns the marker "KoRiSnIk" on a match, USBinformacijaReg returns the matched
' serial, and both return "KoRiSnIki" when nothing matches.
Imports System
Imports System.IO
Imports System.Management

Public Class USB_Serial2
    Public Shared Function USBinformacija(ser_broj As String) As String


        ' Runtime errors are not propagated, including the exception GetSerialNumber throws for a
        ' non-USB drive; execution resumes at the next statement instead.
        On Error Resume Next

        Dim drive As System.IO.DriveInfo
        Dim Dn As String
        Dim PR As String

        Dim SP As USB_Serial2
        Dim serial_temp As String
        Dim ser_b() As String
        Dim hh As Integer
        For Each drive In My.Computer.FileSystem.Drives
            If drive.DriveType = DriveType.Removable Then
                ' Drive names end in a backslash, so "E:\" becomes "E:", the form GetSerialNumber
                ' puts into its WMI query.
                Dn = drive.Name.TrimEnd("\"c)
                If Dn = "A:" Then
                Else
                    SP = New USB_Serial2()
                    serial_temp = SP.GetSerialNumber(Dn)
                    ' With no ';' the argument is compared whole as one serial. Otherwise
                    ' "AB12;CD34" splits into "AB12" and "CD34", each is tested, and the first
                    ' match ends the search.
                    If InStr(1, ser_broj, ";") = 0 Then
                        If ser_broj = serial_temp Then
                            PR = "KoRiSnIk"
                            Return PR
                        End If
                    Else
                        ser_b = ser_broj.Split(";"c)
                        For hh = 0 To UBound(ser_b)
                            If ser_b(hh) = serial_temp Then
                                PR = "KoRiSnIk"
                                Return PR
                            End If
                        Next
                    End If

                End If

            End If
        Next
        ' Reached only when no removable drive matched any of the given serials.
        PR = "KoRiSnIki"
            Return PR

    End Function

    ''' <summary>
    ''' Same drive walk and matching as USBinformacija, but a match returns the serial that matched
    ''' instead of a marker string.
    ''' </summary>
    Public Shared Function USBinformacijaReg(ser_broj As String) As String


        On Error Resume Next

        Dim drive As System.IO.DriveInfo
        Dim Dn As String
        Dim PR As String

        Dim SP As USB_Serial2
        Dim serial_temp As String
        Dim ser_b() As String
        Dim hh As Integer
        For Each drive In My.Computer.FileSystem.Drives
            If drive.DriveType = DriveType.Removable Then
                Dn = drive.Name.TrimEnd("\"c)
                If Dn = "A:" Then
                Else
                    SP = New USB_Serial2()
                    serial_temp = SP.GetSerialNumber(Dn)
                    If InStr(1, ser_broj, ";") = 0 Then
                        If ser_broj = serial_temp Then
                            PR = ser_broj
                            Return PR
                        End If
                    Else
                        ser_b = ser_broj.Split(";"c)
                        For hh = 0 To UBound(ser_b)
                            If ser_b(hh) = serial_temp Then
                                PR = ser_b(hh)
                                Return PR
                            End If
                        Next
                    End If

                End If

            End If
        Next
        PR = "KoRiSnIki"
        Return PR

    End Function

    ''' <summary>
    ''' Maps a drive letter to a USB serial through WMI associations: from the logical disk to its
    ''' partitions, and from each partition to its physical disk drive. It then scans all
    ''' Win32_DiskDrive instances for the one with the same DeviceID. If no association is found, it
    ''' returns an empty string.
    ''' </summary>
    Public Function GetSerialNumber(ByVal DriveLetter As String) As String

        Dim sn As String = ""
        Dim Ln() As String
        Dim dn As String
        Dim Usb As ManagementObject

        'GetRelated() returns more than 1 value
        For Each Usb In New ManagementObject _
        ("Win32_LogicalDisk.DeviceID='" & DriveLetter.TrimEnd("\"c) & "'"). _
        GetRelated("Win32_DiskPartition")
            For Each queryObj As ManagementObject In Usb. _
            GetRelated("Win32_DiskDrive")
                Dim mc As New System.Management.ManagementClass("Win32_DiskDrive")
                'GetInstances() returns resultset
                For Each propInst As ManagementObject In mc.GetInstances()
                    If propInst("DeviceID").ToString = queryObj("DeviceID").ToString Then
                        dn = propInst("PnPDeviceID").ToString
                        ' A PnPDeviceID not starting with "USBSTOR" makes the method throw instead
                        ' of returning a serial.
                        If Not dn.StartsWith("USBSTOR") Then _
                         Throw New System.ApplicationException(DriveLetter & " doesn't appear to be USB Device")
                        Ln = dn.Split("\&".ToCharArray)
                        ' Splitting on both '\' and '&' leaves the serial as the second-to-last
                        ' token. For example, "USBSTOR\DISK&VEN_X&PROD_Y\ABC123&0" gives USBSTOR,
                        ' DISK, VEN_X, PROD_Y, ABC123, 0, so Ln(Ln.Length - 2) is "ABC123".
                        sn = Ln(Ln.Length - 2)
                    End If
                Next
            Next
        Next

        Return sn
    End Function


End Class
