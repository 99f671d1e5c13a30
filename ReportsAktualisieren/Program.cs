/*
 * Starts the report updater with its window shown and waiting for the start button.
 */
using System;
using System.Windows.Forms;

namespace ReportsAktualisieren
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.Run(new Form1(true));
        }
    }
}
