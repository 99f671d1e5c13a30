/*
 * Holds one port's entry in the three-entry array that Dongle_Find_Ex fills.
 */
namespace MXAPI
{
    public struct DNGINFO
    {
        public short LPT_Nr;
        public short LPT_Adr;
        public short DNG_Cnt;
    }
}
