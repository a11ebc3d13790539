/*
 * Names the record operation codes that Compat.DbAccess casts to short and forwards.
 */
using System;
using System.Runtime.CompilerServices;

namespace BtLib;

public enum Operation
{
    UpateChunk = 53,
    InsertExtended = 40,
    StepPreviousExtended = 39,
    StepNextExtended = 38,
    GetNextExtended = 36,
    StepPrevious = 35,
    StepLast = 34,
    StepFirst = 33,
    CreateIndex = 31,
    SetOwner = 29,
    Version = 26,
    Stop = 25,
    StepNext = 24,
    GetDirect = 23,
    GetPosition = 22,
    AbortTrans = 21,
    EndTrans = 20,
    /// <summary>
    /// Transaction and Compat add a lock bias to 19 to form begin-transaction codes, and add 1019
    /// for concurrent ones.
    /// </summary>
    BeginTrans = 19,
    GetDirectory = 18,
    GetLast = 13,
    GetFirst = 12,
    GetLessThanOrEqual = 11,
    GetLessThan = 10,
    GetGreaterOrEqual = 9,
    GetGreater = 8,
    GetPrevious = 7,
    GetNext = 6,
    GetEqual = 5,
    /// <summary>
    /// GetEqual under the name some callers use.
    /// </summary>
    Equal = 5,
    Delete = 4,
    Insert = 2,
    Open = 0,
    Reset = 28,
    Stat = 15,
    Update = 3,
    Close = 1,
    Unlock = 27,
    Create = 14
}
