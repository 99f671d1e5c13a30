// Stand-in fuer MATRIX_ENCRYPT.MxCrypt der Dongle-API: die reine Software-Verschluesselung eines
// 64-Bit-Blocks mit einem 128-Bit-Anwendungsschluessel. Das Verfahren des Herstellers ist hier
// nicht bekannt; der Stand-in verschluesselt mit XTEA (32 Runden, oeffentliches Verfahren), die
// Ergebnisse stimmen also nicht mit denen eines echten Dongles ueberein.
namespace MATRIX_ENCRYPT
{
    public static class MxCrypt
    {
        /// <summary>Verschluesselt aDaten[0..1] an Ort und Stelle mit aSchluessel[0..3].</summary>
        public static void MxApp_Encrypt(uint[] aDaten, uint[] aSchluessel)
        {
            uint v0 = aDaten[0], v1 = aDaten[1], summe = 0;
            const uint delta = 0x9E3779B9;
            for (int i = 0; i < 32; i++)
            {
                v0 += (((v1 << 4) ^ (v1 >> 5)) + v1) ^ (summe + aSchluessel[summe & 3]);
                summe += delta;
                v1 += (((v0 << 4) ^ (v0 >> 5)) + v0) ^ (summe + aSchluessel[(summe >> 11) & 3]);
            }
            aDaten[0] = v0;
            aDaten[1] = v1;
        }
    }
}
