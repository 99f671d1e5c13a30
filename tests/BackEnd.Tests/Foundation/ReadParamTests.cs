/*
 * Tests clsReadParam on INI files written to the temp folder. Keys under [SYSTEM] and [SQL] are
 * mapped to properties, SQLDATENBANK is split at ";" into database name and path, and ErrorNumber
 * reports -1 for a missing file and -2 for a value that cannot be split.
 */
using System.IO;
using readParam;
using Xunit;

namespace BackEnd.Tests.Foundation
{
    // PARAM.INI lesen.
    public class ReadParamTests
    {
        private static string SchreibeIni(params string[] zeilen)
        {
            // A random file name keeps each call's INI separate.
            string datei = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".INI");
            File.WriteAllLines(datei, zeilen);
            return datei;
        }

        [Fact]
        public void Liest_Werte_der_Abschnitte()
        {
            string datei = SchreibeIni(
                "REM Testdatei",
                "[SYSTEM]",
                "PRSTART=C:\\PROG",
                "WG-3STELLIG=1",
                "[SQL]",
                "SQLDB=1",
                "SQLSERVER=srv1",
                "SQLDATENBANK=demodata;c:\\daten",
                "SQLDATENBANKEXTERN=extern;s:\\ex;c:\\ex",
                "EXTERNAR=1",
                "[UNBEKANNT]",
                "EXTERNBD=1");
            var p = new clsReadParam(datei);

            Assert.Equal(0, p.ErrorNumber);
            // A trailing backslash is appended to the PRSTART value.
            Assert.Equal("C:\\PROG\\", p.PRSTART);
            Assert.True(p.WG_dreistellig);
            Assert.Equal(1, p.SQLDB);
            Assert.Equal("demodata", p.DatabaseName);
            // With only one path after the name, both the server path and the client path take
            // that path.
            Assert.Equal("c:\\daten", p.DataPath_Server);
            Assert.Equal("c:\\daten", p.DataPath_Client);
            // Built from SQLSERVER and the database name taken from SQLDATENBANK.
            Assert.Equal("Server Name=srv1;Database Name=demodata;", p.ConnectionString);
            // In SQLDATENBANKEXTERN the third part, "c:\ex", becomes the client path.
            Assert.Equal("c:\\ex", p.DataPathEX_Client);
            Assert.True(p.ExternAR);
            // Schlüssel in einem unbekannten Abschnitt zählen nicht.
            Assert.False(p.ExternBD);
        }

        [Fact]
        public void Meldet_fehlende_Datei_und_Lesefehler()
        {
            Assert.Equal(-1, new clsReadParam(Path.Combine(Path.GetTempPath(), "fehlt-" + Path.GetRandomFileName())).ErrorNumber);
            // Datenbank ohne Pfad: der Wert lässt sich nicht zerlegen.
            Assert.Equal(-2, new clsReadParam(SchreibeIni("[SQL]", "SQLDATENBANK=demodata")).ErrorNumber);
        }
    }
}
