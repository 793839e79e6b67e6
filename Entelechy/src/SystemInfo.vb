' Gathers a text report of the machine's operating system, processors, board and BIOS, memory,
' drives, video adapters and monitors, and sound devices. Each public function stands alone, keeps
' no shared state, needs no call order, and returns its own section with one CRLF-terminated line
' per device, built from resource templates through ResString. The WMI-based sections go through
' Query, so on a runtime without WMI they come back as empty strings instead of failing. Monitor
' details come from the EDID blocks stored in the registry.
Imports System.IO
Imports System.Management

Public Class SystemInfo

    Public Function OperatingSystem() As String
        ' The architecture is passed as the bare text "64" or "86", and the name and service pack
        ' are trimmed first.
        Return ResString(My.Resources.SYSINFO_OS, _
                         Trim(My.Computer.Info.OSFullName), _
                         Trim(Environment.OSVersion.ServicePack), _
                         IIf(Environment.Is64BitOperatingSystem, "64", "86"), _
                         My.Computer.Info.OSVersion)
    End Function
    Public Function Processor() As String
        Dim output As String = String.Empty
        ' Each processor WMI reports adds one line, so a multi-socket machine gives several.
        For Each obj As ManagementObject In Query("SELECT * FROM Win32_Processor")

            Dim processorTemplate As String = My.Resources.SYSINFO_CPU

            Dim cpuId As String = obj.GetPropertyValue("DeviceID").ToString
            Dim cpuName As String = obj.GetPropertyValue("Name").ToString
            Dim socket As String = obj.GetPropertyValue("SocketDesignation").ToString
            Dim frequency As String = obj.GetPropertyValue("CurrentClockSpeed").ToString
            Dim maxFrequency As String = obj.GetPropertyValue("MaxClockSpeed").ToString
            Dim load As String = String.Empty
            ' LoadPercentage can be null, so load stays empty in that case, and that choice drives
            ' the template selection below.
            If Not obj.GetPropertyValue("LoadPercentage") Is Nothing Then
                load = obj.GetPropertyValue("LoadPercentage").ToString
            End If
            Dim voltage As String = obj.GetPropertyValue("CurrentVoltage")?.ToString
            Dim l2Cache As String = obj.GetPropertyValue("L2CacheSize").ToString
            Dim l3Cache As String = String.Empty
            If obj.GetPropertyValue("L3CacheSize") > 0 Then l3Cache = obj.GetPropertyValue("L3CacheSize").ToString

            ' Picks one of four templates. If both L3 and load are empty it uses NOLOADL3, if only
            ' L3 is empty NOL3, if only load is empty NOLOAD, and otherwise the default. All nine
            ' values are still passed, so each template chooses which placeholders it shows.
            If (String.IsNullOrEmpty(l3Cache)) Then
                If (String.IsNullOrEmpty(load)) Then
                    processorTemplate = My.Resources.SYSINFO_CPU_NOLOADL3
                Else
                    processorTemplate = My.Resources.SYSINFO_CPU_NOL3
                End If
            ElseIf (String.IsNullOrEmpty(load)) Then
                processorTemplate = My.Resources.SYSINFO_CPU_NOLOAD
            End If

            output &= ResString(processorTemplate, cpuId, cpuName, socket, frequency, maxFrequency, load, voltage, l2Cache, l3Cache) & vbCrLf


        Next obj
        Return output
    End Function
    Public Function Motherboard() As String
        Dim output As String = String.Empty
        ' All baseboard lines come first, then all BIOS lines.
        For Each obj As ManagementObject In Query("SELECT * FROM Win32_BaseBoard")
            output &= ResString(My.Resources.SYSINFO_MOBO_BOARD, _
                         obj.GetPropertyValue("Manufacturer").ToString, _
                         obj.GetPropertyValue("Product").ToString) & vbCrLf
        Next obj
        For Each obj As ManagementObject In Query("SELECT * FROM Win32_BIOS")
            output &= ResString(My.Resources.SYSINFO_MOBO_BIOS, _
                         obj.GetPropertyValue("Name").ToString, _
                         obj.GetPropertyValue("SMBIOSBIOSVersion").ToString) & vbCrLf
        Next obj
        Return output
    End Function
    Public Function Memory() As String
        ' Each ratio is formatted with "#00%", which multiplies by 100. For example, 4 GB
        ' available of 16 GB gives 0.25, shown as "25%".
        Return ResString(My.Resources.SYSINFO_MEMORY, _
                         ByteSize(My.Computer.Info.TotalPhysicalMemory), _
                         Format(My.Computer.Info.AvailablePhysicalMemory / My.Computer.Info.TotalPhysicalMemory, "#00%"), _
                         ByteSize(My.Computer.Info.TotalVirtualMemory), _
                         Format(My.Computer.Info.AvailableVirtualMemory / My.Computer.Info.TotalVirtualMemory, "#00%"), _
                         ByteSize(Process.GetCurrentProcess.WorkingSet64))
    End Function
    Public Function Drives() As String
        Dim output As String = String.Empty
        For Each drive As DriveInfo In My.Computer.FileSystem.Drives
            ' VolumeLabel, DriveFormat and the size properties throw on a drive that is not ready,
            ' such as an empty optical drive, so those drives get the short template with only
            ' type and name.
            If drive.IsReady Then
                output &= ResString(My.Resources.SYSINFO_DRIVE_READY, _
                                    drive.DriveType.ToString, _
                                    drive.Name, _
                                    drive.VolumeLabel, _
                                    drive.DriveFormat, _
                                    ByteSize(drive.TotalSize), _
                                    Format(drive.TotalFreeSpace / drive.TotalSize, "#00%")) & vbCrLf
            Else
                output &= ResString(My.Resources.SYSINFO_DRIVE_NOTREADY, _
                                    drive.DriveType.ToString, _
                                    drive.Name) & vbCrLf
            End If
        Next drive
        Return output
    End Function
    Public Function Video() As String
        Dim output As String = String.Empty
        For Each obj As ManagementObject In Query("SELECT * FROM Win32_VideoController")
            ' CStr is used for AdapterDACType rather than ToString, so a null value there becomes
            ' an empty string instead of throwing.
            output &= ResString(My.Resources.SYSINFO_VID, _
                         obj.GetPropertyValue("Name").ToString, _
                         ByteSize(obj.GetPropertyValue("AdapterRAM")), _
                         CStr(obj.GetPropertyValue("AdapterDACType"))) & vbCrLf
        Next obj

        ' Where the key is missing (no such registry here) there is no monitor to list.
        For Each Subkey As String In If(My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\DISPLAY")?.GetSubKeyNames, New String() {})

            ' The registry is walked as DISPLAY, then a model subkey, then an instance subkey, and
            ' each instance is a separate monitor entry.
            For Each Subkey2 As String In My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\DISPLAY\" & Subkey).GetSubKeyNames

                ' Only instances that have a Control subkey are read, and the others are skipped.
                If My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\DISPLAY\" & Subkey & "\" & Subkey2).GetSubKeyNames.Contains("Control") Then

                    Dim registryData() As Byte = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\DISPLAY\" & Subkey & "\" & Subkey2 & "\Device Parameters")?.GetValue("EDID")

                    ' Compares the first eight bytes with the fixed EDID header of 0, six times
                    ' 255, and 0 before any field is read.
                    If registryData IsNot Nothing AndAlso registryData(0) = 0 And registryData(1) = 255 And registryData(2) = 255 And registryData(3) = 255 And _
                        registryData(4) = 255 And registryData(5) = 255 And registryData(6) = 255 And registryData(7) = 0 Then

                        ' The bytes are put in swapped order because BitArray indexes from the
                        ' lowest bit of the first byte. This places byte 8's bits at indices 8–15
                        ' and byte 9's at 0–7, so index 15 is the top bit of the big-endian 16-bit
                        ' value.
                        Dim byteSwapper As New BitArray(New Byte() {registryData(9), registryData(8)})
                        Dim byte1 As String = IIf(byteSwapper.Item(14), "1", "0") & _
                            IIf(byteSwapper.Item(13), "1", "0") & _
                            IIf(byteSwapper.Item(12), "1", "0") & _
                            IIf(byteSwapper.Item(11), "1", "0") & _
                            IIf(byteSwapper.Item(10), "1", "0")
                        Dim byte2 As String = IIf(byteSwapper.Item(9), "1", "0") & _
                            IIf(byteSwapper.Item(8), "1", "0") & _
                            IIf(byteSwapper.Item(7), "1", "0") & _
                            IIf(byteSwapper.Item(6), "1", "0") & _
                            IIf(byteSwapper.Item(5), "1", "0")
                        Dim byte3 As String = IIf(byteSwapper.Item(4), "1", "0") & _
                            IIf(byteSwapper.Item(3), "1", "0") & _
                            IIf(byteSwapper.Item(2), "1", "0") & _
                            IIf(byteSwapper.Item(1), "1", "0") & _
                            IIf(byteSwapper.Item(0), "1", "0")
                        ' Each 5-bit group plus 64 gives a capital letter: 1 becomes "A" and 26
                        ' becomes "Z".
                        Dim manufacturer As String = Chr(Convert.ToByte(byte1, 2) + 64) & _
                            Chr(Convert.ToByte(byte2, 2) + 64) & _
                            Chr(Convert.ToByte(byte3, 2) + 64)
                        ' Bytes 11 and 10 are joined as hex with byte 11 first and read as a
                        ' 16-bit number. For example, byte 10 = 0x34 and byte 11 = 0x12 give
                        ' "1234", which is 4660.
                        Dim productID As String = CInt(Convert.ToInt16(ProductKeyCodec.PadHex(registryData(11), 2) + ProductKeyCodec.PadHex(registryData(10), 2), 16))
                        Dim manufactureDate As String = "Week " & registryData(16) & " of " & (1990 + registryData(17))
                        Dim edidVersion As String = registryData(18) & "." & registryData(19)
                        Dim byteMask As New BitArray(New Byte() {registryData(20)})
                        ' Bytes 21 and 22 are taken as width and height in centimetres. The
                        ' diagonal is divided by 2.54 to get inches, so 52 and 29 give about 59.5
                        ' cm, shown as "~23.4\"".
                        Dim dimensions As String = "~" & Math.Round(Math.Sqrt((registryData(21) ^ 2) + (registryData(22) ^ 2)) / 2.54, 1) & """"
                        ' When the 16-bit value at bytes 54–55 is zero, the centimetre-based text
                        ' above is kept. Otherwise the text is rebuilt from the block starting at
                        ' byte 54.
                        If Convert.ToInt16(ProductKeyCodec.PadHex(registryData(55), 2) + ProductKeyCodec.PadHex(registryData(54), 2), 16) > 0 Then
                            ' Each of these values takes a high nibble as bits 8–11 over a full
                            ' low byte. For example, byte 58 = 0x70 and byte 56 = 0x80 give 0x780,
                            ' which is 1920.
                            Dim hDisplay As Integer = ((registryData(58) And 240) << 4) + registryData(56)
                            Dim vDisplay As Integer = ((registryData(61) And 240) << 4) + registryData(59)
                            ' hBlank and vBlank are divided by 25.4 below, so they are treated as
                            ' millimetres when forming the diagonal in inches.
                            Dim hBlank As Integer = ((registryData(68) And 240) << 4) + registryData(66)
                            Dim vBlank As Integer = ((registryData(68) And 15) << 8) + registryData(67)
                            ' Bit 7 of byte 71 adds the " (Interlaced)" tag.
                            dimensions = hDisplay & "x" & vDisplay & IIf((registryData(71) And 128), " (Interlaced)", String.Empty) & " (~" & Math.Round(Math.Sqrt(hBlank ^ 2 + vBlank ^ 2) / 25.4, 1) & """)"
                        End If

                        Dim deviceDesc As String = My.Computer.Registry.LocalMachine.OpenSubKey("SYSTEM\CurrentControlSet\Enum\DISPLAY\" & Subkey & "\" & Subkey2)?.GetValue("DeviceDesc", String.Empty)?.ToString
                        ' DeviceDesc can be a resource reference followed by ";" and a readable
                        ' name, and only the text after the last ";" is kept.
                        If Not String.IsNullOrEmpty(deviceDesc) AndAlso deviceDesc.Contains(";") Then
                            deviceDesc = deviceDesc.Substring(deviceDesc.LastIndexOf(";") + 1)
                        End If
                        ' A monitor whose description is empty is left out even when its EDID was
                        ' read.
                        If Not String.IsNullOrEmpty(deviceDesc) Then
                            output &= ResString(My.Resources.SYSINFO_DISP, _
                                                deviceDesc, _
                                                manufacturer, _
                                                productID, _
                                                dimensions, _
                                                registryData(16), _
                                                1990 + registryData(17)) & vbCrLf
                        End If

                    End If
                End If
            Next Subkey2
        Next Subkey

        Return output
    End Function
    Public Function Audio() As String
        Dim output As String = String.Empty
        For Each obj As ManagementObject In Query("SELECT * FROM Win32_SoundDevice")
            output &= ResString(My.Resources.SYSINFO_AUD, obj.GetPropertyValue("Name").ToString) & vbCrLf
        Next obj
        Return output
    End Function

    ''' <summary>What WMI answers to a query; nothing where there is no WMI (Mono throws NotImplementedException).</summary>
    Private Shared Function Query(ByVal wql As String) As IEnumerable(Of ManagementObject)
        Try
            ' ToList forces enumeration inside the Try, so a NotImplementedException raised while
            ' iterating, not only by the Get call, is still caught.
            Return New ManagementObjectSearcher("root\CIMV2", wql).Get.Cast(Of ManagementObject).ToList
        Catch ex As NotImplementedException
            Return New ManagementObject() {}
        End Try
    End Function

End Class
