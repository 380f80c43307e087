/*
 * Runs HardwareID's non-public static Main by reflection against a temporary WMI repository text
 * file, then expects HID.txt in the working directory to hold one line: machine name, last
 * processor ID and product UUID joined by hyphens.
 */
using System;
using System.IO;
using System.Reflection;
using Xunit;

public class ProgramTests
{
    [Fact]
    public void MainWritesMachineNameLastProcessorAndUuid()
    {
        string folder = Directory.CreateTempSubdirectory().FullName;
        string repository = Path.Combine(folder, "wmi.txt");
        // Two processor sections make the expected P2 show that the later entry wins over P1.
        File.WriteAllText(repository, "[Win32_Processor]\nProcessorId = P1\n[Win32_Processor]\nProcessorId = P2\n" +
                                      "[Win32_ComputerSystemProduct]\nUUID = U-1\n");
        Environment.SetEnvironmentVariable("WMI_REPOSITORY", repository);
        Directory.SetCurrentDirectory(folder);

        Assembly.Load("HardwareID").GetType("HardwareID.Program")
            .GetMethod("Main", BindingFlags.NonPublic | BindingFlags.Static)
            .Invoke(null, new object[] { new string[0] });

        Assert.Equal(new[] { Environment.MachineName + "-P2-U-1" }, File.ReadAllLines(Path.Combine(folder, "HID.txt")));
    }
}
