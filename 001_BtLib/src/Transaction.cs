/*
 * Static transaction control over Module.BTRCALL. Begin and BeginConCurrent send the lock bias
 * plus 19 or plus 1019, End sends 20 and Abort sends 21, all with null buffers. The parameterless
 * overloads use the shared static m_lock, which the static constructor sets to NoLock. The
 * overloads that take a bias accept only the listed values and throw for anything else, rather
 * than returning an error code as Compat does.
 */
using System;
using System.Runtime.CompilerServices;

namespace BtLib;

public enum ExtendedMode
{
    UC,
    EG
}

public enum LockBias
{
    MultiNoWait = 400,
    SingleNoWait = 300,
    Multi = 200,
    NoLock = 0,
    Single = 100
}

public class Transaction
{
    /// <summary>
    /// Shared by every caller in the process; the Lock setter stores any value without checking it.
    /// </summary>
    private static LockBias m_lock;

    public static unsafe short Begin()
    {
        // With m_lock at Multi (200), this sends 219.
        var result = (short)Module.BTRCALL((short)((int)(m_lock + 19)), null, null, null, null, 0, 0);
        return result;
    }

    public static unsafe short Begin(LockBias @lock)
    {
        switch (@lock)
        {
            case LockBias.Single:
            case LockBias.Multi:
            case LockBias.SingleNoWait:
            case LockBias.MultiNoWait:
            case LockBias.NoLock:
                var result = (short)Module.BTRCALL((short)((int)(@lock + 19)), null, null, null, null, 0, 0);
                return result;
            default:
                throw new Exception(Exception.Errors.OutOfMemroy);
        }
    }

    public static unsafe short BeginConCurrent()
    {
        var result = (short)Module.BTRCALL((short)((int)(m_lock + 1019)), null, null, null, null, 0, 0);
        return result;
    }

    public static unsafe short BeginConCurrent(LockBias @lock)
    {
        switch (@lock)
        {
            case LockBias.Single:
            case LockBias.Multi:
            case LockBias.SingleNoWait:
            case LockBias.MultiNoWait:
            case LockBias.NoLock:
            // 500 has no LockBias member but is still accepted here, giving code 1519.
            case (LockBias)500:
                var result = (short)Module.BTRCALL((short)((int)(@lock + 1019)), null, null, null, null, 0, 0);
                return result;
            default:
                throw new Exception(Exception.Errors.OutOfMemroy);
        }
    }

    public static unsafe short End()
    {
        var result = (short)Module.BTRCALL((short)20, null, null, null, null, 0, 0);
        return result;
    }

    public static unsafe short Abort()
    {
        var result = (short)Module.BTRCALL((short)21, null, null, null, null, 0, 0);
        return result;
    }

    public static LockBias Lock
    {
        get => m_lock;
        set => m_lock = value;
    }

    static Transaction()
    {
        m_lock = LockBias.NoLock;
    }
}
