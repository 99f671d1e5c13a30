/*
 * Wraps native reader routines. Instance methods pass a per-object handle plus their own arguments
 * to Mns- and Mnp-prefixed members. Static methods such as Init, Exit, GetIndx and the port and
 * USB checks take no handle. Each string argument is copied into unmanaged ANSI memory, passed as
 * a pointer and freed after the call returns. Blk and Map are sequential-layout classes with fixed
 * byte arrays, and each can be built from a raw buffer at a byte offset.
 */
using System;
using System.Runtime.InteropServices;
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
   public partial class Mpr
   {
      /// <summary>
      /// Handle passed as the first argument to every instance call; the constructor sets it to
      /// UInt32.MaxValue and no shown code changes it.
      /// </summary>
      uint nHnd;
      uint nFlg;

      public Mpr()
      {
         nHnd = UInt32.MaxValue;
      }

      public uint WriteField(uint nTyp, uint nNum, uint nOfs, uint nSiz, uint nVal)
      {
         return MnsWriteField(nHnd, nTyp, nNum, nOfs, nSiz, nVal);
      }

      public uint SetBlockAttr(uint nNum, byte cTyp, byte cAtr)
      {
         return MnsSetBlockAttr(nHnd, nNum, cTyp, cAtr);
      }

      public uint SetUsedBytes(ushort wUse)
      {
         return MnsSetUsedBytes(nHnd, wUse);
      }

      internal uint WaitAck(uint nSec)
      {
         return MnpWaitAck(nHnd, nSec);
      }

      public uint Flush()
      {
         return MnpFlush(nHnd);
      }

      public uint ReaderState(uint cLed)
      {
         // The LED value is narrowed to a byte, so only its low eight bits reach the native call;
         // for example, 0x1FF arrives as 0xFF.
         return MnpReaderState(nHnd, (byte)cLed);
      }

      public unsafe uint Display(byte cAtr, int nLin, string sTxt)
      {
         uint nRet;
         IntPtr ptr;
         sbyte* sBuf;

          // The text is copied as ANSI into unmanaged memory, which is freed below once the native
          // call has returned.
          ptr = Marshal.StringToHGlobalAnsi(sTxt);
          sBuf = (sbyte*)ptr.ToPointer();

          nRet = MnpDisplay(nHnd, cAtr, nLin, sBuf);

          ptr = new IntPtr(sBuf);
          Marshal.FreeHGlobal(ptr);

          return (nRet);
      }

      public static uint About()
      {
         return MnpAbout();
      }

      public static unsafe uint Init()
      {
         // Passes a null pointer instead of a name.
         return MnpInit(null);
      }

      public static unsafe uint Init(string sNam)
      {
         uint nRet;
         IntPtr ptr;
         sbyte* sBuf;

         ptr = Marshal.StringToHGlobalAnsi(sNam);
         sBuf = (sbyte*)ptr.ToPointer();

         nRet = MnpInit(sBuf);

         ptr = new IntPtr(sBuf);
         Marshal.FreeHGlobal(ptr);

         return (nRet); ;
      }

      public static uint Exit()
      {
         return MnpExit();
      }

      public static unsafe uint GetIndx(string sStr)
      {
         uint nRet;
         IntPtr ptr;
         sbyte* sBuf;

         ptr = Marshal.StringToHGlobalAnsi(sStr);
         sBuf = (sbyte*)ptr.ToPointer();

         nRet = MnpGetIndx(sBuf);

         ptr = new IntPtr(sBuf);
         Marshal.FreeHGlobal(ptr);

         return (nRet);
      }

      public uint Close()
      {
         return MnpClose(nHnd);
      }

      public static bool ComChk(uint nCom)
      {
         // Any nonzero native result counts as true.
         return (MpcComChk(nCom) != 0) ? (true) : (false);
      }

      public static uint UsbDev()
      {
         return MpcUsbDev();
      }

      public static uint UsbSnr(uint nDev)
      {
         return MpcUsbSnr(nDev);
      }

      [StructLayout(LayoutKind.Sequential)]
      public partial class Blk
      {
         /// <summary>
         /// Two header bytes followed by eight data bytes give a ten-byte layout, the same size as
         /// Map.
         /// </summary>
         [MarshalAs(UnmanagedType.ByValArray, SizeConst = 2)]
         private byte[] aHdr;
         [MarshalAs(UnmanagedType.ByValArray, SizeConst = 8)]
         public byte[] aBlk;

         /// <summary>
         /// Allocates fresh arrays and copies into them, so the new block shares no storage with
         /// blk; CopyTo throws if a source array is longer than two or eight bytes.
         /// </summary>
         public Blk(Blk blk)
         {
            this.aHdr = new byte[2];
            this.aBlk = new byte[8];

            blk.aHdr.CopyTo(this.aHdr, 0);
            blk.aBlk.CopyTo(this.aBlk, 0);
         }

         unsafe internal Blk(byte* pImg, int nOfs)
         {
             // nOfs is a byte offset, so an nOfs of 10 starts at the eleventh byte of the image.
             Make((byte*)((IntPtr)pImg + nOfs));
         }
      }

      [StructLayout(LayoutKind.Sequential)]
      public partial class Map
      {
         [MarshalAs(UnmanagedType.ByValArray, SizeConst = 10)]
         private byte[] aMap;

         unsafe internal Map(byte* pBuf, int nOfs)
         {
             Make((byte*)((IntPtr)pBuf + nOfs));
         }
      }
   }
}
