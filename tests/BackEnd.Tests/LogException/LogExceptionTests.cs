/*
 * Creates the exception logger for a plain exception and for a Pervasive database exception, then
 * checks the workstation's log file. The file must hold both messages, and its first line must
 * start with CD: and today's date. The workstation name is random so the file name cannot clash
 * with other runs, and the file is deleted afterwards.
 */
using System;
using System.IO;
using LogException;
using Pervasive.Data.SqlClient;
using Xunit;

namespace BackEnd.Tests.LogException
{
    // clsLogException schreibt beim Erzeugen kalog<ws>.log im aktuellen Verzeichnis.
    public class LogExceptionTests
    {
        [Fact]
        public void Ausnahme_wird_ins_Logbuch_des_Arbeitsplatzes_geschrieben()
        {
            // Eight hex characters from a new GUID, so the log file name is new for every run.
            string sWS = "T" + Guid.NewGuid().ToString("N").Substring(0, 8);
            string sDatei = "kalog" + sWS + ".log";
            try
            {
                new clsLogException(new InvalidOperationException("Bon nicht gefunden"), sWS);
                new clsLogException(new PsqlException("Datenbank fehlt", -1206), sWS);

                // The file is read from the current directory, where the constructor writes it.
                string[] zeilen = File.ReadAllLines(sDatei);
                string text = string.Join("\n", zeilen);
                Assert.StartsWith("CD:" + DateTime.Now.ToString("dd.MM.yy"), zeilen[0]);
                Assert.Contains("Exception: Bon nicht gefunden", text);
                Assert.Contains("Exception: Datenbank fehlt", text);
            }
            finally
            {
                File.Delete(sDatei);
            }
        }
    }
}
