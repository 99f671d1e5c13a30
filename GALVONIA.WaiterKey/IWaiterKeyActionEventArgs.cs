/*
 * COM-visible members, each with a fixed DispId for late-bound callers, describing a key action:
 * its WaiterKeyActionType and the key bytes, with two id conversions.
 */
using System;
using System.Runtime.InteropServices;
namespace GALVONIA.WaiterKey
{
    [Guid("B130AC1C-8322-4522-94EC-811308D7CE8D")]
    public interface IWaiterKeyActionEventArgs
    {
        [DispId(1)]
        String IdAsString();
        [DispId(2)]
        ulong IdAsUlong();
        [DispId(3)]
        String ToString();
        [DispId(4)]
        WaiterKeyActionType Type { get; }
        [DispId(5)]
        Byte[] WaiterKeyId { get; }
    }
}
