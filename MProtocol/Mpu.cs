/*
 * Exposes static methods that each pass their arguments unchanged, in the same order, to a
 * matching Mpu-prefixed member and return its result with no logic of their own. No state is kept,
 * so the calls may be made in any order.
 */
using System.Security;

#pragma warning disable CS8600 // Converting null literal or possible null value to non-nullable type.
#pragma warning disable CS8601 // Possible null reference assignment.
#pragma warning disable CS8603 // Possible null reference return.
#pragma warning disable CS8625 // Cannot convert null literal to non-nullable reference type.
#pragma warning disable CS8618 // Non-nullable variable must contain a non-null value when exiting constructor. Consider declaring it as nullable.
#pragma warning disable CS0108 // Member hides inherited member; missing new keyword
#pragma warning disable IDE1006 // Naming Styles

namespace MProtocol
{
   public partial class Mpu
   {
      public static uint AND(uint a, uint b)
      {
         return MpuAND(a, b);
      }

      public static uint OR(uint a, uint b)
      {
         return MpuOR(a, b);
      }

      public static uint XOR(uint a, uint b)
      {
         return MpuXOR(a, b);
      }

      public static uint SHL(uint v, int n)
      {
         return MpuSHL(v, n);
      }

      public static uint SHR(uint v, int n)
      {
         return MpuSHR(v, n);
      }

      public static uint SetBit(uint v, int n)
      {
         return MpuSetBit(v, n);
      }

      public static uint DelBit(uint v, int n)
      {
         return MpuDelBit(v, n);
      }

      public static uint GetBit(uint v, int n)
      {
         return MpuGetBit(v, n);
      }

      /// <summary>
      /// Returns the native result directly as a bool rather than a uint.
      /// </summary>
      public static bool TstBit(uint v, int n)
      {
         return MpuTstBit(v, n);
      }

      /// <summary>
      /// Unlike the other helpers, this one returns a ushort, so its result fits in sixteen bits.
      /// </summary>
      public static ushort Mask(int o, int s)
      {
         return MpuMask(o, s);
      }

      /// <summary>
      /// d, m and y are forwarded in that order, with no range checking here.
      /// </summary>
      public static uint EncodeDate(uint d, uint m, uint y)
      {
         return MpuEncodeDate(d, m, y);
      }

      public static uint SystemDate()
      {
         return MpuSystemDate();
      }
   }
}
