''' <summary>
''' Each test writes its own repository for the WMI stand-in and points WMI_REPOSITORY at it; being
''' in one class, the tests do not run in parallel.
''' </summary>
Public Class HardwareIDTests
    ''' <summary>
    ''' Writes the repository text to a fresh temp file and points the process-wide WMI_REPOSITORY
    ''' at it. The stub searcher reads that variable each time a query runs, so a HardwareID
    ''' returned here sees this text until the next Machine call changes the variable.
    ''' </summary>
    Private Shared Function Machine(ByVal Repository As String) As HardwareID
        Dim Path As String = IO.Path.GetTempFileName
        IO.File.WriteAllText(Path, Repository)
        Environment.SetEnvironmentVariable("WMI_REPOSITORY", Path)
        Return New HardwareID
    End Function

    <Fact>
    Public Sub GetNICReadsAdapters()
        ' Each property is a Name = Value line after its [class] header, and the stub trims the
        ' spaces around both.
        Dim HID = Machine("[Win32_NetworkAdapter]" & vbLf & "MACAddress = 00:11:22:33:44:55" & vbLf &
                          "Manufacturer = Intel" & vbLf & "Description = Ethernet")
        HID.GetNIC()
        Assert.Equal({"00:11:22:33:44:55", "Intel", "Ethernet"}, {HID.NICs(0).MAC, HID.NICs(0).Manufacturer, HID.NICs(0).Description})
    End Sub

    <Fact>
    Public Sub GetHDReadsDrivesWithSwappedSerial()
        Dim HID = Machine("[Win32_DiskDrive]" & vbLf & "Model = SSD" & vbLf & "InterfaceType = SCSI" & vbLf &
                          "MediaType = Fixed" & vbLf & "SerialNumber = ABCD")
        HID.GetHD()
        ' The stored serial has each adjacent pair of characters swapped, so ABCD becomes BADC.
        Assert.Equal({"SSD", "SCSI", "Fixed", "BADC"}, {HID.HDs(0).Model, HID.HDs(0).InterfaceType, HID.HDs(0).MediaType, HID.HDs(0).SerialNumber})
    End Sub

    <Fact>
    Public Sub GetBIOSReadsBIOS()
        Dim HID = Machine("[Win32_BIOS]" & vbLf & "SerialNumber = B1" & vbLf & "Manufacturer = AMI" & vbLf & "Description = v1")
        HID.GetBIOS()
        Assert.Equal({"B1", "AMI", "v1"}, {HID.BIOSs(0).SerialNumber, HID.BIOSs(0).Manufacturer, HID.BIOSs(0).Description})
    End Sub

    <Fact>
    Public Sub GetMBReadsBaseboard()
        Dim HID = Machine("[Win32_BaseBoard]" & vbLf & "SerialNumber = M1" & vbLf & "Product = B450")
        HID.GetMB()
        Assert.Equal({"M1", "B450"}, {HID.MB.SerialNumber, HID.MB.Product})
    End Sub

    <Fact>
    Public Sub GetCPUReadsProcessors()
        Dim HID = Machine("[Win32_Processor]" & vbLf & "ProcessorId = P1" & vbLf & "Description = x64" & vbLf & "Manufacturer = Intel")
        HID.GetCPU()
        Assert.Equal({"P1", "x64", "Intel"}, {HID.CPUs(0).ProcessorID, HID.CPUs(0).Description, HID.CPUs(0).Manufacturer})
    End Sub

    <Fact>
    Public Sub GetMD5GivesUppercaseHex()
        ' This is the MD5 of abc from the standard test vector, written as uppercase hex with no
        ' separators.
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", HardwareID.GetMD5("abc"))
    End Sub

    <Fact>
    Public Sub EntriesWithoutKeyOrFromMicrosoftAreLeftOut()
        Dim HID = Machine("[Win32_NetworkAdapter]" & vbLf & "Manufacturer = Intel" & vbLf &
                          "[Win32_NetworkAdapter]" & vbLf & "MACAddress = 01" & vbLf & "Manufacturer = Microsoft" & vbLf &
                          "[Win32_BIOS]" & vbLf & "Manufacturer = AMI" & vbLf &
                          "[Win32_Processor]" & vbLf & "Manufacturer = Intel")
        HID.GetNIC()
        HID.GetBIOS()
        HID.GetCPU()
        ' Four entries are dropped: an adapter without MACAddress, an adapter whose Manufacturer
        ' is Microsoft, a BIOS without SerialNumber and a processor without ProcessorId.
        Assert.Equal({0, 0, 0}, {HID.NICs.Count, HID.BIOSs.Count, HID.CPUs.Count})
    End Sub

    <Fact>
    Public Sub FirstOnlyStopsAfterFirstEntryAndGetsAppend()
        Dim HID = Machine("[Win32_NetworkAdapter]" & vbLf & "MACAddress = 01" & vbLf & "Manufacturer = A" & vbLf &
                          "[Win32_NetworkAdapter]" & vbLf & "MACAddress = 02" & vbLf & "Manufacturer = A" & vbLf &
                          "[Win32_DiskDrive]" & vbLf & "[Win32_DiskDrive]" & vbLf &
                          "[Win32_BIOS]" & vbLf & "SerialNumber = 1" & vbLf & "[Win32_BIOS]" & vbLf & "SerialNumber = 2" & vbLf &
                          "[Win32_Processor]" & vbLf & "ProcessorId = 1" & vbLf & "[Win32_Processor]" & vbLf & "ProcessorId = 2")
        ' Passing True keeps only the first match, even for two drives that have no properties at
        ' all. The lists are not cleared between calls, so the second GetNIC(True) appends 01
        ' again and NICs holds 2.
        HID.GetNIC(True)
        HID.GetHD(True)
        HID.GetBIOS(True)
        HID.GetCPU(True)
        HID.GetNIC(True)
        Assert.Equal({2, 1, 1, 1}, {HID.NICs.Count, HID.HDs.Count, HID.BIOSs.Count, HID.CPUs.Count})
        Assert.Equal({"01", "01"}, {HID.NICs(0).MAC, HID.NICs(1).MAC})
    End Sub

    <Fact>
    Public Sub MissingFieldsReadUnknownAndSerialsSwapPairwise()
        Dim HID = Machine("[Win32_NetworkAdapter]" & vbLf & "MACAddress = 01" & vbLf & "Manufacturer = A" & vbLf &
                          "[Win32_DiskDrive]" & vbLf & "SerialNumber = ABCDE" & vbLf & "[Win32_DiskDrive]")
        HID.GetNIC()
        HID.GetHD()
        ' An absent property reads as the text Unknown.
        Assert.Equal("Unknown", HID.NICs(0).Description)
        ' The swap also applies to the placeholder and leaves an odd last character in place:
        ' ABCDE gives BADCE, and Unknown gives nUnkwon (Un, kn and ow swapped, final n kept).
        Assert.Equal({"BADCE", "nUnkwon", "Unknown"}, {HID.HDs(0).SerialNumber, HID.HDs(1).SerialNumber, HID.HDs(1).Model})
    End Sub

    <Fact>
    Public Sub LastBaseboardWinsAndNoneLeavesMBNothing()
        Dim HID = Machine("[Win32_BaseBoard]" & vbLf & "SerialNumber = M1" & vbLf & "[Win32_BaseBoard]" & vbLf & "SerialNumber = M2")
        HID.GetMB()
        ' With two baseboards, the later one overwrites MB.
        Assert.Equal("M2", HID.MB.SerialNumber)

        ' A new Machine call repoints the variable, and a baseboard that lacks SerialNumber leaves
        ' MB Nothing.
        HID = Machine("[Win32_BaseBoard]" & vbLf & "Product = B450")
        HID.GetMB()
        Assert.Null(HID.MB)
    End Sub
End Class
