// Stand-in für BtLib.Operation (Btrieve-Operationen): jeder Name, den die Aufrufer schreiben;
// mehrere Schreibweisen meinen dieselbe Operation.
namespace BtLib
{
    public enum Operation
    {
        GetEqual = 5, Equal = 5, Get_equal = 5, GET_EQUAL = 5, EqualKey = 5, EqualKeyField = 5, GetEqualKey = 5,
        RETRIEVE_EQUAL = 5, BtrvGetEqual = 5, Get = 5, Equals = 5,
        GetNext = 6, Next = 6,
        GetPrevious = 7,
        GetGreaterOrEqual = 9, GreaterOrEqual = 9, GetGreaterThanOrEqual = 9, GET_GREATER_OR_EQUAL = 9,
        GetLessOrEqual = 11, GetLessThanOrEqual = 11, GetKeyLessOrEqual = 11, RETRIEVE_LE = 11,
        GetFirst = 12, First = 12,
        GetLast = 13, Last = 13,
        Insert = 2, INSERT = 2,
        Update = 3, UPDATE = 3,
        InsertOrUpdate = 20
    }
}
