/*
 * Starts external processes: a shell command left to run for a fixed time, and an MSBuild build
 * whose output becomes an exception on failure.
 */
using System;
using System.Diagnostics;
using System.Threading;

namespace SELDEVEX
{
    public class CmdLibrary
    {
        public static void ExecuteCommand(string Command)
        {
            // /K keeps the shell open after the command, so the method sleeps 50 seconds and then
            // asks the window to close rather than waiting for an exit.
            Process processTemp = Process.Start(new ProcessStartInfo("cmd.exe", "/K " + Command) { CreateNoWindow = true, UseShellExecute = true });
            Thread.Sleep(50000);
            processTemp.CloseMainWindow();
        }

        public static void MSBuild(string Command)
        {
            Process processTemp = Process.Start(new ProcessStartInfo(@"C:\Program Files (x86)\Microsoft Visual Studio\2019\Professional\MSBuild\Current\Bin\msbuild.exe") { Arguments = Command, CreateNoWindow = true, UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true });
            // Standard output is read to the end before WaitForExit, so the child cannot block on
            // a full output pipe while this thread waits.
            string output = processTemp.StandardOutput.ReadToEnd();
            processTemp.WaitForExit();

            // Only exit code 1 is treated as failure; the thrown message is the captured build
            // output.
            if (processTemp.ExitCode == 1)
            {
                throw new Exception(output);
            }

        }

    }
}
