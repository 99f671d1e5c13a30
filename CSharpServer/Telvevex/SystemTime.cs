/*
 * Eight 16-bit fields in declared order, matching the Win32 SYSTEMTIME layout.
 */
using System;
using System.Runtime.InteropServices;

namespace Telvevex
{
    /// <summary>
    /// Sequential layout keeps this field order in memory.
    /// </summary>
    [StructLayout(LayoutKind.Sequential)]
    public struct SystemTime
    {
      public ushort Year;
      public ushort Month;
      public ushort DayOfWeek;
      public ushort Day;
      public ushort Hour;
      public ushort Minute;
      public ushort Second;
      public ushort Millisecond;
    }
}
