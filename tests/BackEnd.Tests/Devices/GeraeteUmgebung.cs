/*
 * Tests that change the process-wide current directory share one collection with parallel runs
 * switched off. MitTempOrdner gives each test a fresh temp folder as working directory, and
 * Dispose restores the old directory and deletes the folder. Its helpers poll for a condition,
 * start processes in the folder and stop them with SIGTERM first, and find the repository root
 * from the source path.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.CompilerServices;
using System.Threading;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // Tests, die das Arbeitsverzeichnis wechseln (PARAM.INI, COMn-Ports), laufen allein.
    [CollectionDefinition("Geraete-Arbeitsverzeichnis", DisableParallelization = true)]
    public class GeraeteArbeitsverzeichnis
    {
    }

    // Eigener frischer Ordner je Test, für die Dauer des Tests das Arbeitsverzeichnis.
    public abstract class MitTempOrdner : IDisposable
    {
        /// <summary>
        /// Captured while the field initializers run, before the constructor switches the
        /// directory, so Dispose can restore it.
        /// </summary>
        private readonly string _vorher = Environment.CurrentDirectory;
        protected readonly string Ordner = Path.Combine(Path.GetTempPath(), "devices-" + Path.GetRandomFileName());

        protected MitTempOrdner()
        {
            Directory.CreateDirectory(Ordner);
            Environment.CurrentDirectory = Ordner;
        }

        public void Dispose()
        {
            // The old directory is restored before deleting, so the folder is no longer the
            // working directory.
            Environment.CurrentDirectory = _vorher;
            try { Directory.Delete(Ordner, true); } catch (IOException) { }
        }

        protected static void WarteBis(Func<bool> bedingung, string was)
        {
            // Polls every 20 ms for up to 10 seconds, then throws a TimeoutException naming what
            // was awaited.
            DateTime ende = DateTime.Now.AddSeconds(10);
            while (!bedingung())
            {
                if (DateTime.Now > ende) throw new TimeoutException("Gewartet auf: " + was);
                Thread.Sleep(20);
            }
        }

        // Startet einen Prozess im Testordner; Beenden mit SIGTERM, damit er aufräumt.
        protected Process Starte(string programm, string argumente)
        {
            return Process.Start(new ProcessStartInfo(programm, argumente) { WorkingDirectory = Ordner, UseShellExecute = false });
        }

        protected static void Beende(Process p)
        {
            if (p.HasExited) return;
            // SIGTERM via kill gives the process 5 seconds to finish; only then is it killed
            // outright.
            Process.Start("kill", "-TERM " + p.Id).WaitForExit();
            if (!p.WaitForExit(5000)) p.Kill();
        }

        /// <summary>
        /// CallerFilePath is filled in at compile time with the calling source file; three levels
        /// above its folder is the repository root.
        /// </summary>
        protected static string Wurzel([CallerFilePath] string datei = "")
        {
            // tests/BackEnd.Tests/Devices/<datei> -> Wurzel des Repositorys
            return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(datei), "..", "..", ".."));
        }
    }
}
