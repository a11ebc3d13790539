/*
 * Works against a native database block reached through m_pDb. Transaction calls go straight to
 * Module.BTRCALL with an operation code and null buffers. Table queries read a table count and a
 * table array directly out of the memory m_pDb points to. The lock bias lives in m_sLockBias,
 * which starts at NoLock and is changed through DbSetLockBias or the Lock property. Private
 * helpers trim space-padded native strings, total record widths, find a table entry by name, map
 * open modes and blank a field slot by type code.
 */
using System;
using System.Runtime.CompilerServices;
using BtLib;

namespace BtLib;

public partial class Compat
{
    /// <summary>
    /// The int at offset 128 is read as the table count, and the int at offset 132 as the address
    /// of an array of 564-byte table entries, each with a null-terminated name at offset 292.
    /// </summary>
    private unsafe _VBM_DB *m_pDb;
    private string m_DDFDir;
    private string m_OwnerName;
    private short m_OpenMode;
    private short m_sFileFlag;
    private short m_sLockBias;
    private bool m_bDelayedResolve;
    private byte m_ucNullKeyValue;

    /// <summary>
    /// Walks back from the last byte while it is a space and writes a zero after the last non-space
    /// byte. For "AB  " with len 4, the zero goes at index 2.
    /// </summary>
    private unsafe sbyte *Strip(sbyte *psz, int len)
    {
        var lpTrimEnd = psz + len - 1;
        // If every byte is a space, len reaches 0 with no terminator written and psz comes back as
        // it was.
        while (len > 0)
        {
            if (*lpTrimEnd == 32)
            {
                len--;
                lpTrimEnd--;
                continue;
            }

            *(lpTrimEnd + 1) = 0;
            return psz;
        }

        return psz;
    }

    /// <summary>
    /// Sums the width at offset 6 of each 18-byte entry, skipping entries whose short at offset 4
    /// is 12 or 13. Widths 10, 4 and 20 with the middle entry typed 12 give 30.
    /// </summary>
    private unsafe int GetRecordSize(_FIELD_INFO *pFieldInfo, int iNumOfFields)
    {
        var iRecordSize = 0;
        for (var i = 0; i < iNumOfFields; i++)
        {
            if (*(short *)((nint)pFieldInfo + 4) != 12 && *(short *)((nint)pFieldInfo + 4) != 13)
            {
                iRecordSize += *(short *)((nint)pFieldInfo + 6);
            }

            pFieldInfo = (_FIELD_INFO *)((nint)pFieldInfo + 18);
        }

        return iRecordSize;
    }

    /// <summary>
    /// Linear search by exact strcmp match on the entry name. Returns a pointer into the native
    /// array, or null if no table matches.
    /// </summary>
    private unsafe _VBM_TABLE *GetTableInfo(sbyte *lpTableName)
    {
        for (var i = 0; i < *(int *)((nint)m_pDb + 128); i++)
        {
            if (Module.strcmp((sbyte*)(*(int*)((nint)m_pDb + 132) + i * 564 + 292), lpTableName) == 0)
            {
                void* intPtr = (void*)(*(int *)((nint)m_pDb + 132) + i * 564);
                return (_VBM_TABLE *)intPtr;
            }
        }

        return null;
    }

    /// <summary>
    /// Codes 0 to 4 become 0 to -4, 5 becomes -32 and 6 becomes -64. Any other value falls back to
    /// 0.
    /// </summary>
    private int TranslateOpenMode(short sOpenMode)
    {
        return sOpenMode switch
        {
            0 => 0,
            1 => -1,
            2 => -2,
            3 => -3,
            4 => -4,
            5 => -32,
            6 => -64,
            _ => 0
        };
    }

    /// <summary>
    /// Writes the blank value for one field slot of the given type code. Types 2, 9 and 19 always
    /// take 8 bytes and types 3 and 4 take 4 bytes, whatever iSize says.
    /// </summary>
    private unsafe void ClearFileBuf(sbyte *lpTo, int iDataType, int iSize)
    {
        switch (iDataType)
        {
            case 0:
                Module.memset((void*)lpTo, 32, (uint)iSize);
                break;
            case 1:
            case 14:
                // Only 4 and 1 are honoured; any other size, such as 8, clears just 2 bytes.
                switch (iSize)
                {
                    case 4:
                        Module.memset((void*)lpTo, 0, 4u);
                        break;
                    case 1:
                        *lpTo = 0;
                        break;
                    default:
                        Module.memset((void*)lpTo, 0, 2u);
                        break;
                }

                break;
            case 2:
            case 9:
            case 19:
                Module.memset((void*)lpTo, 0, 8u);
                break;
            case 3:
            case 4:
                Module.memset((void*)lpTo, 0, 4u);
                break;
            case 5:
            case 6:
            case 12:
            case 13:
                Module.memset((void*)lpTo, 0, (uint)iSize);
                break;
            case 7:
                *lpTo = 0;
                break;
            case 8:
            case 17:
            case 18:
                // Fills iSize-1 bytes with '0' and ends with '{', so iSize must be at least 1.
                Module.memset((void*)lpTo, 48, (uint)(iSize - 1));
                *(lpTo + iSize - 1) = 123;
                break;
            case 10:
                *lpTo = 0;
                break;
            case 11:
                Module.memset((void*)lpTo, 0, 1u);
                break;
            case 15:
                Module.memset((void*)lpTo, 0, iSize == 4 ? 4u : 2u);
                break;
            // Type 16, and any code not listed, leaves the buffer untouched.
            case 16:
                break;
        }
    }

    public unsafe Compat()
    {
        m_pDb = null;
        m_bDelayedResolve = false;
        m_sLockBias = (short)LockBias.NoLock;
    }

    public unsafe short DbAllClose()
    {
        return (short)AllClose(m_pDb);
    }

    public short DbAccess(Operation op, string table, string key)
    {
        return DbAccess((short)op, table, key);
    }

    public unsafe short DbAbortTransaction()
    {
        var result = (short)Module.BTRCALL((short)21, null, null, 0, null, 0, 0);
        return result;
    }

    public unsafe short DbEndTransaction()
    {
        var result = (short)Module.BTRCALL((short)20, null, null, 0, null, 0, 0);
        return result;
    }

    /// <summary>
    /// The operation code is the bias plus 1019, so 200 sends 1219. Unlike DbBeginTransaction, this
    /// also accepts 500.
    /// </summary>
    public unsafe short DbBeginConCurTransaction(short sLockBias)
    {
        switch (sLockBias)
        {
            case 0:
            case 100:
            case 200:
            case 300:
            case 400:
            case 500:
                var intPtr = Module.BTRCALL((short)(sLockBias + 1019), null, null, 0, null, 0, 0);
                var result = (short)intPtr;
                return result;
            default:
                // Rejected biases return -10 without calling BTRCALL.
                result = -10;
                return result;
        }
    }

    public unsafe short DbBeginTransaction(short sLockBias)
    {
        switch (sLockBias)
        {
            case 0:
            case 100:
            case 200:
            case 300:
            case 400:
                // Operation code is BeginTrans (19) plus the bias, so 300 sends 319.
                var intPtr = Module.BTRCALL((short)(sLockBias + 19), null, null, 0, null, 0, 0);
                var result = (short)intPtr;
                return result;
            default:
                result = -10;
                return result;
        }
    }

    /// <summary>
    /// Only stores the five accepted biases; any other value returns -10 and keeps the old bias.
    /// </summary>
    public short DbSetLockBias(short sLockBias)
    {
        switch (sLockBias)
        {
            case 0:
            case 100:
            case 200:
            case 300:
            case 400:
                m_sLockBias = sLockBias;
                var result = (short)0;
                return result;
            default:
                result = (short)-10;
                return result;
        }
    }

    public unsafe short DbGetNumOfTable(short* pNumOfTable)
    {
        short result;
        if (m_pDb == null)
        {
            result = (short)-20;
        }
        else
        {
            *pNumOfTable = (short)*(int *)((nint)m_pDb + 128);
            result = (short)0;
        }

        return result;
    }

    public unsafe short DbGetTableName(short sID, ref string ppTableName)
    {
        short result;
        if (m_pDb == null)
        {
            result = (short)-20;
        }
        else if (sID < 0 || sID >= *(int *)((nint)m_pDb + 128))
        {
            result = (short)-4;
        }
        else
        {
            var strPtr = *(int *)((nint)m_pDb + 132) + sID * 564;
            // Copies the native null-terminated name into a new managed string.
            ppTableName = new string((sbyte*)(strPtr + 292));
            result = (short)0;
        }

        return result;
    }

    public string DDFDir
    {
        get => m_DDFDir;
        set => m_DDFDir = value;
    }

    public string OwnerName
    {
        get => m_OwnerName;
        set => m_OwnerName = value;
    }

    /// <summary>
    /// Unlike DbSetLockBias, this setter stores any value unchecked.
    /// </summary>
    public short Lock
    {
        get => m_sLockBias;
        set => m_sLockBias = value;
    }

    public short FileFlag
    {
        get => m_sFileFlag;
        set => m_sFileFlag = value;
    }

    public byte NullKeyValue
    {
        get => m_ucNullKeyValue;
        set => m_ucNullKeyValue = value;
    }
}
