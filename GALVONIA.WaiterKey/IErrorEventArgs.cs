/*
 * COM dispatch interface for error arguments; the DispIds give late-bound callers fixed member
 * numbers.
 */
using System;
using System.Runtime.InteropServices;

namespace GALVONIA.WaiterKey
{
    [Guid("01B1F2C0-F20C-4DE7-BA42-A9B78339FBA1")]
    public interface IErrorEventArgs
    {
        [DispId(1)]
        Exception Exception{get;}
        [DispId(2)]
        string Message    { get;}
        [DispId(3)]
        string ToString();
    }
}
