/*
 * Holds one field's name, an int type code and a value. BtrieveTypes lists the type codes used for
 * fields.
 */
using System.Runtime.CompilerServices;

namespace BtLib;

public enum BtrieveTypes
{
    blob=21,
    wzstring=26,
    wstring=25,
    timestamp=20,
    currency=19,
    numericsa=18,
    numericsts=17,
    bit=16,
    autoinc=15,
    lvar=13,
    note=12,
    zstring=11,
    lstring=10,
    bfloat=9,
    numeric=8,
    logical=7,
    money=6,
    @decimal=5,
    time=4,
    date=3,
    ieeefloat=2,
    integer=1,
    @string=0
}

public class Field
{
    private string m_Name;
    private int m_iDataType;
    private object m_Value;

    public Field()
    {
#pragma warning disable 8625
        m_Name = null;
#pragma warning restore 8625
        m_iDataType = 0;
    }

    public string Name
    {
        get => m_Name;
        set => m_Name = value;
    }

    /// <summary>
    /// Stored as int rather than BtrieveTypes, so a cast is needed to compare against the enum.
    /// </summary>
    public int DataType
    {
        get => m_iDataType;
        set => m_iDataType = value;
    }

    public object Value
    {
        get
        {
            object result = null;
            result = new object();
            return result;
        }
        set => m_Value = value;
    }
}
