using System;
using System.Runtime.InteropServices;

internal partial class Module
{
	// The Ddf options: DateType, SignNibble, FloatSize and FillSpace.
	private static int dateType;
	private static int signNibble;
	private static short floatSize;
	private static bool fillSpace;

	/// <summary>
	/// The DataColumn type of a field.
	/// </summary>
	public unsafe static Type GetFieldType(BtLib._VBM_FIELD* pField)
	{
		switch ((BtLib.BtrieveTypes)pField->nDataType)
		{
		case BtLib.BtrieveTypes.integer:
		case BtLib.BtrieveTypes.autoinc:
			return pField->nSize == 8 ? typeof(long) : typeof(int);
		case BtLib.BtrieveTypes.ieeefloat:
		case BtLib.BtrieveTypes.bfloat:
			return typeof(double);
		case BtLib.BtrieveTypes.date:
		case BtLib.BtrieveTypes.time:
		case BtLib.BtrieveTypes.timestamp:
			return typeof(DateTime);
		case BtLib.BtrieveTypes.logical:
		case BtLib.BtrieveTypes.bit:
			return typeof(bool);
		default:
			return typeof(string);
		}
	}

	/// <summary>
	/// A fixed field of iSize bytes as a string without its trailing spaces.
	/// </summary>
	public unsafe static string FieldToString(sbyte* lpField, int iSize)
	{
		sbyte* tmp = stackalloc sbyte[iSize + 1];
		memcpy(tmp, lpField, (uint)iSize);
		*(tmp + iSize) = 0;
		TrimTrailingSpaces(tmp, iSize);
		ushort* bstr = AnsiToBstr(tmp);
		if (bstr == null)
		{
			throw new BtLib.Exception(BtLib.Exception.Errors.OutOfMemroy);
		}
		string result = new string((char*)bstr);
		Marshal.FreeBSTR((IntPtr)bstr);
		return result;
	}
}
