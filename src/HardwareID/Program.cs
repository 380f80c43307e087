/*
 * Builds a hardware identifier from the machine name, the processor ID and the system product
 * UUID, read through WMI and joined with hyphens, then writes it as the only line of HID.txt in
 * the working directory.
 */
using System;
using System.IO;
using System.Management;

namespace HardwareID
{
    class Program
    {
        static void Main(string[] args)
        {
           
                string name = System.Environment.MachineName;

                string cpuserialnum = "";
                ManagementObjectSearcher mos = new ManagementObjectSearcher("Select ProcessorID From Win32_processor");
                // With several processors, each pass overwrites the value, so the last one
                // returned wins; with none, it stays empty.
                foreach (ManagementObject mo in mos.Get())
                {
                    cpuserialnum = mo["ProcessorID"].ToString();
                }

                ManagementObjectSearcher searcher = new ManagementObjectSearcher("SELECT UUID FROM Win32_ComputerSystemProduct");
                ManagementObjectCollection moc = searcher.Get();
                string uuid = string.Empty;
                foreach (ManagementObject mo in moc)
                {
                    uuid = mo["UUID"] as string;
                }

                string id = name + "-" + cpuserialnum + "-" + uuid;
                string[] lines = { id };

                // Any existing HID.txt is replaced.
                File.WriteAllLines("HID.txt", lines);

            
        }
    }
}
