/*
 * Each test runs installHelper.exe inside the test's own AppDomain with one parameter and checks
 * what it left behind through the stubs. For "u" that is the Notify stub's notify.txt and the
 * registry value ihelper. For "i" it is the SendMessages stub's line on the console, which the
 * test captures by swapping Console.Out for the call.
 */
using System;
using System.IO;
using Microsoft.Win32;
using Xunit;

namespace csTests
{
    public class InstallHelperTests
    {
        private static readonly string Bin = AppDomain.CurrentDomain.BaseDirectory;

        // installHelper's Main, run from its assembly file beside the tests, with Mono's registry
        // in a folder of the test's own.
        private static void RunInstallHelper(string parameter)
        {
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Bin, "registry"));
            AppDomain.CurrentDomain.ExecuteAssembly(Path.Combine(Bin, "installHelper.exe"), new[] { parameter });
        }

        [Fact]
        public void URegistersAutoSyncAtTimeChangeOnceAndClearsIhelper()
        {
            string notify = Path.Combine(Bin, "notify.txt");
            // Notify adds to an existing file, so deleting it first leaves only this run's lines
            // to count.
            File.Delete(notify);
            RunInstallHelper("u");

            string[] lines = File.ReadAllLines(notify);
            Assert.Single(lines);
            // Bin ends in '/', which is trimmed, and the app path is joined with a backslash. With
            // Bin "/x/bin/", the line is "TimeChange", a tab, then "/x/bin\autoSync.exe".
            Assert.Equal("TimeChange\t" + Bin.TrimEnd('/') + "\\autoSync.exe", lines[0]);
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(@"Software\Apps\wetter3MK"))
                Assert.Equal(0, key.GetValue("ihelper"));
        }

        [Fact]
        public void ISendsTheBroadcast()
        {
            TextWriter console = Console.Out;
            StringWriter output = new StringWriter();
            Console.SetOut(output);
            try
            {
                RunInstallHelper("i");
            }
            finally
            {
                Console.SetOut(console);
            }
            // Exactly one broadcast line is written, and nothing else reaches the console.
            Assert.Equal("broadcast: refresh" + Environment.NewLine, output.ToString());
        }
    }
}
