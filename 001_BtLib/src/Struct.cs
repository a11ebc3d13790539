using System.Runtime.InteropServices;

namespace BtLib
{
	/// <summary>
	/// The engine's operation codes under their C names, as the library's own calls use them.
	/// </summary>
	internal enum _BTRIEVE
	{
		B_OPEN = 0,
		B_CLOSE = 1,
		B_DELETE = 4,
		B_GET_NEXT = 6,
		B_GET_FIRST = 12
	}

	/// <summary>
	/// The loaded dictionary: one _VBM_TABLE per FILE.DDF entry.
	/// </summary>
	internal unsafe struct _VBM_DB
	{
		public int nTables;
		public _VBM_TABLE* pTable;
	}

	internal unsafe struct _VBM_FIELDS
	{
		public int nFields;
		public _VBM_FIELD* pField;
	}

	/// <summary>
	/// 64 bytes, the NUL-terminated name first. For a named index nOffset holds the key number.
	/// </summary>
	[StructLayout( LayoutKind.Sequential, Size = 64 )]
	internal unsafe struct _VBM_FIELD
	{
		public fixed sbyte szName[ 41 ];
		public short nDataType;
		public short nOffset;
		public short nSize;
		public short nDec;
	}

	/// <summary>
	/// One table of the dictionary. A Record gets its own copy, with its own position block
	/// (nClientID) and record buffer (pRec, nDataSize bytes).
	/// </summary>
	internal unsafe struct _VBM_TABLE
	{
		public fixed sbyte nClientID[ 128 ];
		public fixed sbyte __Caption[ 21 ];
		public fixed sbyte _filename[ 65 ];
		public short nFileID;
		public int __OpenFlag;
		public _VBM_FIELDS tFields;
		public _VBM_FIELDS tIndexes;
		public _FIELD_INFO* pFieldInfo;
		public int nIndexInfo;
		public _INDEX_INFO* pIndexInfo;
		public sbyte* pRec;
		public int nDataSize;
	}

	/// <summary>
	/// 18 bytes per field, read by the Module key helpers: type at 4, size at 6, offset at 8, id at 14.
	/// </summary>
	[StructLayout( LayoutKind.Sequential, Pack = 1, Size = 18 )]
	internal struct _FIELD_INFO
	{
		public short nFile;
		public short nDec;
		public short nDataType;
		public short nSize;
		public short nOffset;
		public short nFlags;
		public short nReserved;
		public short nId;
	}

	/// <summary>
	/// One key segment, in int slots as the Module key helpers read them; the flags are VB booleans
	/// (-1 true).
	/// </summary>
	internal struct _INDEX_INFO
	{
		public int nKeyNo;
		public int bDup;
		public int bModify;
		public int bAscend;
		public int bNullKey;
		public int bSegment;
		public int nPart;
		public int nFile;
		public int nFieldId;
	}

	internal unsafe struct llist
	{
		public sbyte* pData;
		public llist* pNext;
	}
}
