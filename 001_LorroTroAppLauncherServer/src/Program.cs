/*
 * Starts the launcher only when no other process with the same executable name is running, then
 * creates the main form and runs a message loop not tied to that form.
 */
namespace LorroTro.AppLauncher.Server
{
    using System;
    using System.Diagnostics;
    using System.IO;
    using System.Windows.Forms;

    static class Program
    {
        /// <summary>
        /// Haupteinstiegspunkt für die Anwendung.
        /// </summary>
        [STAThread]
        static void Main()
        {
            string processName = Path.GetFileNameWithoutExtension(AppDomain.CurrentDomain.FriendlyName);
            Process[] arrProcesses = Process.GetProcessesByName(processName);
            // The list includes this process, so more than one entry means another instance is
            // already running.
            if (arrProcesses.Length > 1)
                Environment.Exit(0);

            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            new Form1();
            // Run has no form argument, so it neither shows Form1 nor ends when Form1 closes.
            Application.Run();
        }
    }
}
