' Reads hardware details from WMI: network adapters, disk drives, BIOS, baseboard and processors.
' Each Get method runs a WQL query, builds one record per returned row, and reads each property
' through ObjValue, which turns unreadable or null values into "Unknown". NIC, HD, BIOS and CPU
' records are appended to this instance's lists, so calling a method again adds duplicates. GetMB
' instead overwrites the single MB property. The shared GetMD5 stands apart and hashes any string
' the caller builds, for example from these values.
Imports System.Management
Imports System.Security.Cryptography
Imports System.Text

Namespace BeldeNo.HardwareID
Public Class HardwareID
    ''' <summary>
    ''' The lists start empty and only grow, since no method here clears them.
    ''' </summary>
    Public Property NICs As New List(Of NIC)
    Public Property HDs As New List(Of HD)
    Public Property BIOSs As New List(Of BIOS)
    Public Property CPUs As New List(Of CPU)
    ''' <summary>
    ''' Stays Nothing until GetMB finds a baseboard row with a non-null serial.
    ''' </summary>
    Public Property MB As MB

    Public Sub GetNIC(Optional ByVal FirstOnly As Boolean = False)
        ' Adapters with no MAC, or whose Manufacturer equals 'Microsoft', never reach the loop.
        Dim SQL As String = "SELECT * FROM Win32_NetworkAdapter WHERE ((MACAddress Is Not NULL)" & _
                            "AND (Manufacturer <> 'Microsoft'))"
        Dim Searcher As New ManagementObjectSearcher(SQL)
        Dim Collection As ManagementObjectCollection = Searcher.Get
        Dim Item As ManagementObject
        Dim NIC As NIC
        For Each Item In Collection
            Try
                NIC = New NIC
                ' MacAddress is read directly rather than through ObjValue, so a null value would
                ' throw and the catch would skip the adapter instead of storing "Unknown".
                NIC.MAC = Item("MacAddress").ToString
                NIC.Manufacturer = ObjValue(Item, "Manufacturer")
                NIC.Description = ObjValue(Item, "Description")

                NICs.Add(NIC)
                ' FirstOnly stops after the first record actually added, because a row that throws
                ' is skipped and the loop moves on.
                If FirstOnly Then Exit Sub
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub GetHD(Optional ByVal FirstOnly As Boolean = False)
        Dim SQL As String = "SELECT * FROM Win32_DiskDrive"
        Dim Searcher As New ManagementObjectSearcher(SQL)
        Dim Collection As ManagementObjectCollection = Searcher.Get
        Dim Item As ManagementObject
        Dim HD As HD
        For Each Item In Collection
            Try
                HD = New HD
                HD.Model = ObjValue(Item, "Model")
                HD.InterfaceType = ObjValue(Item, "InterfaceType")
                HD.MediaType = ObjValue(Item, "MediaType")
                ' The raw serial has each pair of characters swapped, so "BADC" is stored as
                ' "ABCD".
                HD.SerialNumber = Swap(ObjValue(Item, "SerialNumber"))

                HDs.Add(HD)
                If FirstOnly Then Exit Sub
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub GetBIOS(Optional ByVal FirstOnly As Boolean = False)
        'Tested, Win7 does not have access to SerialNumber in Win32_BIOS without Admin rights
        'This might change if the control is to be run on an Admin login.
        Dim SQL As String = "SELECT * FROM Win32_BIOS WHERE (SerialNumber IS NOT NULL)"
        Dim Searcher As New ManagementObjectSearcher(SQL)
        Dim Collection As ManagementObjectCollection = Searcher.Get
        Dim Item As ManagementObject
        Dim BIOS As BIOS
        For Each Item In Collection
            Try
                BIOS = New BIOS
                BIOS.SerialNumber = ObjValue(Item, "SerialNumber")
                BIOS.Manufacturer = ObjValue(Item, "Manufacturer")
                BIOS.Description = ObjValue(Item, "Description")

                BIOSs.Add(BIOS)
                If FirstOnly Then Exit Sub
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub GetMB()
        Dim SQL As String = "SELECT * FROM Win32_BaseBoard WHERE (SerialNumber IS NOT NULL)"
        Dim Searcher As New ManagementObjectSearcher(SQL)
        Dim Collection As ManagementObjectCollection = Searcher.Get
        Dim Item As ManagementObject

        For Each Item In Collection
            Try
                '**Only returns if there are results from the search
                MB = New MB
                MB.SerialNumber = ObjValue(Item, "SerialNumber")
                MB.Product = ObjValue(Item, "Product")
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub GetCPU(Optional ByVal FirstOnly As Boolean = False)
        Dim SQL As String = "SELECT * FROM Win32_Processor WHERE (ProcessorId IS NOT NULL)"
        Dim Searcher As New ManagementObjectSearcher(SQL)
        Dim Collection As ManagementObjectCollection = Searcher.Get
        Dim Item As ManagementObject
        Dim CPU As CPU
        For Each Item In Collection
            Try
                CPU = New CPU
                CPU.ProcessorID = ObjValue(Item, "ProcessorId")
                CPU.Description = ObjValue(Item, "Description")
                CPU.Manufacturer = ObjValue(Item, "Manufacturer")

                CPUs.Add(CPU)
                If FirstOnly Then Exit Sub
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Function ObjValue(ByVal obj As ManagementObject, ByVal Name As String) As String
        Try
            ' A null property makes ToString throw, and a missing property name makes the indexer
            ' throw; both end in "Unknown".
            Return obj(Name).ToString
        Catch ex As Exception
            Return "Unknown"
        End Try
    End Function

    Private Function Swap(ByVal Serial As String) As String
        ' ASCII encoding maps any non-ASCII character to '?' before swapping.
        Dim Data As Byte() = System.Text.Encoding.ASCII.GetBytes(Serial)
        Dim Tmp As Byte
        ' Only whole pairs are swapped: for "abcde", i runs 0 then 2, giving "badce" with the
        ' trailing 'e' unchanged. For an empty string the loop does not run.
        For i = 0 To Data.Length - 2 Step 2
            'Swaps Alternating Bytes in a String
            Tmp = Data(i)
            Data(i) = Data(i + 1)
            Data(i + 1) = Tmp
        Next

        Return System.Text.Encoding.ASCII.GetString(Data)
    End Function

    Public Shared Function GetMD5(ByVal Data As String) As String
        Dim MD5 As MD5 = MD5.Create
        ' Hashes the UTF-8 bytes of the input into a 16-byte MD5 digest.
        Dim Hash As Byte() = MD5.ComputeHash(Encoding.UTF8.GetBytes(Data))

        Dim Sb As New StringBuilder
        For i = 0 To Hash.Length - 1
            ' "X2" writes each byte as two uppercase hex digits, so the result is always 32
            ' characters.
            Sb.Append(Hash(i).ToString("X2"))
        Next

        Return Sb.ToString
    End Function
End Class
End Namespace
