/*
 * Checks that MatrixFunktionen turns a missing dongle into neutral results, without a message
 * window: a dongle count of 0, serial number 0 after a failed read, and false after a failed
 * write, on both USB and LPT1.
 */
using matrix;
using Xunit;

namespace BackEnd.Tests.Devices
{
    // matrix: die Dongle-Jobs ohne Meldungsfenster, mit dem Stand-in stubs/MXAPI (findet keinen Dongle).
    public class MatrixTests
    {
        [Fact]
        public void Number_of_Dongles_ohneDongle_Null()
        {
            Assert.Equal(0, new MatrixFunktionen("USB").Number_of_Dongles());
        }

        [Fact]
        public void Read_Dongle_SerNr_Lesefehler_wirdNull()
        {
            Assert.Equal(0, new MatrixFunktionen("LPT1").Read_Dongle_SerNr());
        }

        [Fact]
        public void Write_Dongle_Data_Schreibfehler_wirdFalse()
        {
            Assert.False(new MatrixFunktionen("USB").Write_Dongle_Data(4711));
        }
    }
}
