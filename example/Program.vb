''' <summary>
''' Reads this machine's hardware through the library and prints it.
''' </summary>
Module Program
    Sub Main()
        Dim HID As New HardwareID
        ' Each Get call fills its collection (or MB) on HID, and the loops below print only what
        ' these calls gathered.
        HID.GetNIC()
        HID.GetHD()
        HID.GetBIOS()
        HID.GetMB()
        HID.GetCPU()

        For Each NIC In HID.NICs
            Console.WriteLine("NIC: " & NIC.MAC & ", " & NIC.Manufacturer & ", " & NIC.Description)
        Next
        For Each HD In HID.HDs
            Console.WriteLine("HD: " & HD.Model & ", " & HD.InterfaceType & ", " & HD.MediaType & ", " & HD.SerialNumber)
        Next
        For Each BIOS In HID.BIOSs
            Console.WriteLine("BIOS: " & BIOS.SerialNumber & ", " & BIOS.Manufacturer & ", " & BIOS.Description)
        Next
        ' MB is Nothing when no baseboard with a serial number was read.
        If HID.MB IsNot Nothing Then Console.WriteLine("MB: " & HID.MB.SerialNumber & ", " & HID.MB.Product)
        For Each CPU In HID.CPUs
            Console.WriteLine("CPU: " & CPU.ProcessorID & ", " & CPU.Description & ", " & CPU.Manufacturer)
        Next

        ' The hash reads element 0 of both lists, so it needs at least one CPU and one drive;
        ' GetHD stores drive serials pair-swapped.
        If HID.CPUs.Count > 0 AndAlso HID.HDs.Count > 0 Then
            Console.WriteLine("MD5: " & HardwareID.GetMD5(HID.CPUs(0).ProcessorID & HID.HDs(0).SerialNumber))
        End If
    End Sub
End Module
