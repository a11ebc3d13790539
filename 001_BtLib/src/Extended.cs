/*
 * Walks a native result buffer that holds a run of records, and turns a record into fields of this
 * Hashtable, a DataSet row, or a raw copy for the caller. Starting at byte 2 of m_lpData, each
 * record has a 6-byte header (a 16-bit data length, then a 32-bit position) followed by its data.
 * Every move walks the headers again from the first record, keeps m_nCurrentIndex below
 * m_sResultCount, and passes the record's data pointer to buildCollection. Small tokenizers split
 * search text into digit, quoted and name tokens. A linked list (m_first, with m_nFieldCount
 * nodes) holds field entries.
 */
using System;
using System.Collections;
using System.Data;

namespace BtLib
{
	/// <summary>
	/// Summary description for Extended.
	/// </summary>
	
	public partial class Extended : Hashtable
	{
		//==========
		// Variable
		//==========
		unsafe private _VBM_TABLE* m_pTable;
		unsafe private sbyte * m_lpData;
		private bool		m_IgnoreCase = false;
		private string		m_SearchCond;
		private string		m_Index;
		private short		m_sResultCount = 0;
		private short		m_sSkipRecords = 0;
		private short		m_sMaxRecords = -1;
		private short		m_sKeyNo = 0;
		private LockBias	m_lock;
		private ExtendedMode m_mode;
		unsafe private llist*	m_first;
		private int			m_nFieldCount;
		private int			m_nCurrentIndex;

		unsafe private sbyte* eatSpaces( sbyte * lpStr )
		{
			while( *lpStr == ' ' )			// skip spaces
				lpStr++;

			return lpStr;
		}
		
		/// <summary>
		/// Copies at most iResultBufSize digits and then writes a NUL after them. It returns a
		/// pointer to the first byte it did not copy.
		/// </summary>
		unsafe private sbyte* getDigitToken( 
				sbyte *	lpStr,			// input
				sbyte *	lpResults,		// output
				int			iResultBufSize)	// input
		{
			while( Module.isdigit( * lpStr ) !=0 )
			{
				*lpResults++ = *lpStr++;
				if( --iResultBufSize == 0 )
					break;
			}
			*lpResults = 0;

			return lpStr;
		}
		
		/// <summary>
		/// A token that opens with a double quote, single quote or slash runs to the same mark or
		/// to a control byte, and the closing mark is consumed: 'ab c' x yields ab c. Any other
		/// token stops at the first byte of 32 or less.
		/// </summary>
		unsafe private byte* getStrToken( 
				byte *	lpStr,			// input
				sbyte *	lpResults,		// output
				int			iResultBufSize)	// input
		{
			if( *lpStr == '\"' || *lpStr == '\'' || *lpStr == '/' )
			{
				sbyte qMark = (sbyte)(*lpStr);
				lpStr++;
				while( *lpStr >= 32 && (sbyte)(*lpStr) != qMark )
				{
					*lpResults++ = (sbyte)(*lpStr);
					lpStr++;
					if( --iResultBufSize == 0 )
						break;
				}
				if( (sbyte)(*lpStr) == qMark )
				{
					lpStr++;
				}
			}
			else
			{
				while( *lpStr > 32 )
				{
					*lpResults++ = (sbyte)(*lpStr);
					lpStr++;
					if( --iResultBufSize == 0 )
						break;
				}
			}
			*lpResults = 0;

			return lpStr;
		}
		
		/// <summary>
		/// Stops at a comma, a space or a control byte, so "NAME,AGE" yields NAME and leaves the
		/// pointer on the comma. A multibyte lead byte is copied together with the next byte, so a
		/// trail byte cannot end the name.
		/// </summary>
		unsafe private byte * getNameStrToken( 
			byte *	lpStr,			// input
			sbyte *	lpResults,		// output
			int	iResultBufSize		// input
			)
		{
			while( true )
			{
				if( Module._ismbblead( *lpStr ) !=0 )
				{
					*lpResults++ = (sbyte)(*lpStr);
					lpStr++;
					if( --iResultBufSize == 0 )
						break;
					*lpResults++ = (sbyte)(*lpStr);
					lpStr++;
					if( --iResultBufSize == 0 )
						break;
				}
				else if (*lpStr > 32 && *lpStr != ',')
				{
					*lpResults++ = (sbyte)(*lpStr);
					lpStr++;
					if( --iResultBufSize == 0 )
						break;
				}
				else
				{
					break;
				}
			}
			*lpResults = 0;

			return lpStr;
		}
		
		/// <summary>
		/// Field descriptors lie in 64-byte slots that begin with the NUL-terminated name. The
		/// match is case-sensitive, and -1 means no field matched.
		/// </summary>
		unsafe private int getFieldIDByName(
			_VBM_TABLE * pTable,
			sbyte *   lpFieldName )
		{
			int i;

			for( i=0; i<pTable->tFields.nFields; i++ )
			{
				if( Module.strcmp( (sbyte*)pTable->tFields.pField + i * 64,
									lpFieldName ) == 0 )
				{
					return i;				// match
				}
			}

			return -1;
		}

		unsafe private DataColumn GetDataColumn(_VBM_FIELD* pField)
		{
			DataColumn dc = null;
			dc = new DataColumn();
			if (dc == null)
			{
				throw new BtLib.Exception { ErrorCode = BtLib.Exception.Errors.OutOfMemroy };
			}
	
			dc.DataType = Module.GetFieldType( pField );
            dc.ColumnName = new string((sbyte*)pField);
            dc.Caption = new string((sbyte*)pField);
			return dc;
		}

		/// <summary>
		/// Frees exactly m_nFieldCount nodes starting at m_first, so the count must equal the list
		/// length. Each node's pData is released with free and the node itself with delete.
		/// </summary>
		public unsafe void ClearField()
		{
			llist*	first = m_first;
			for( int i=0; i<m_nFieldCount; i++ )
			{
				Module.free( (void*)(first->pData) );		// ppName
				llist* p = first;
				first = first->pNext;
				Module.delete( p );
			}
			this.m_nFieldCount = 0;
			this.m_first = null;
		}

		public unsafe bool MoveFirst()
		{
			m_nCurrentIndex = 0;
			if( m_sResultCount <= 0 )
				return false;
			// Offset 8 is the first record's data: the 2 bytes before the headers plus that
			// record's 6-byte header.
			buildCollection( (m_lpData + 8) );

			return true;					// status
		}

		/// <summary>
		/// Returns false past the end; landing on the last record builds it and returns true.
		/// </summary>
		unsafe public bool MoveNext()
		{
			// The index is raised before the check, so after a false return it stays past the end
			// and Position reports -1.
			m_nCurrentIndex++;
			if( m_nCurrentIndex >= m_sResultCount )
				return false;

			// move to the specified location by m_nCurrentIndex
			sbyte * dataBuf;
			// With record lengths 10 and 20, record 1's header sits at 2+6+10=18 and record 2's at
			// 18+6+20=44.
			dataBuf = m_lpData + 2;
			for( int i=0; i<m_nCurrentIndex; i++ )
			{
				short cb = *(short *)dataBuf;
				dataBuf += 6;
				dataBuf += cb;
			}
			// move to the next record
			
			buildCollection( dataBuf + 6 );
			return true;
		}

		unsafe public bool MoveTo( int index )
		{
			if( index >= m_sResultCount )
				return false;
			// move to the specified location by m_nCurrentIndex
			sbyte * dataBuf;
			dataBuf = m_lpData + 2;
			for( int i=0; i<index; i++ )
			{
				short cb = *(short *)dataBuf;
				dataBuf += 6;
				dataBuf += cb;
			}
			// move to the next record
			
			buildCollection( dataBuf + 6 );
			// The index changes only on success, so a rejected index leaves the current record as
			// it was.
			m_nCurrentIndex = index;
			return true;
		}

		unsafe public bool MoveLast()
		{
			// With zero results there is no record slot to read.
			if( m_sResultCount <= 0 )
				return false;
			m_nCurrentIndex = m_sResultCount-1;
			sbyte * dataBuf;
			dataBuf = m_lpData + 2;
			for( int i=0; i<m_nCurrentIndex; i++ )
			{
				short cb = *(short *)dataBuf;
				dataBuf += 6;
				dataBuf += cb;
			}
			buildCollection( dataBuf + 6 );
			return true;
		}

		unsafe public void GetData( IntPtr pStructure )
		{
			sbyte * dataBuf;
			// With zero results there is no record to copy.
			if( m_sResultCount <= 0 )
				return;
			dataBuf = m_lpData + 2;
			for( int i=0; i<m_nCurrentIndex; i++ )
			{
				short iCB = *(short *)dataBuf;
				dataBuf += 6;
				dataBuf += iCB;
			}
			// The copy length is taken from the current record's own header.
			short cb = *(short *)dataBuf;
			// The caller's structure must hold at least cb bytes.
			Module.memcpy( pStructure.ToPointer(), dataBuf+6, (uint)cb );
		}

		/// <summary>
		/// Returns true only for the six listed status codes; any other status counts as no record.
		/// </summary>
		public bool RecordExsists( short status )
		{
			switch( status )
			{
				case 0:
				case 9:
				case 60:
				case 64:
				case 65:
				case 22:
					return true;
			}
			return false;
		}

		unsafe public void Fill( DataSet pDs )
		{
			sbyte * dataBuf;

			dataBuf = m_lpData + 2;
			for( int i=0; i<m_sResultCount; i++ )
			{
				add2DataSet( pDs, dataBuf + 6);
				short cb = *(short *)dataBuf;
				dataBuf += 6;
				dataBuf += cb;
			}
		}

		unsafe public DataSet GetDataSet()
		{
			DataSet ds = null;
			DataTable dt = GetDataTable();
			ds = new DataSet( new string( m_pTable->__Caption ) );
			ds.Tables.Add( dt );
			
			return ds;
		}

		public bool IgnoreCase 
		{ 
			get
			{
				return m_IgnoreCase;
			}
			set
			{
				m_IgnoreCase = value;
			}
		}

		public string SearchCond
		{
			get
			{
				return m_SearchCond;
			}
			set
			{
				m_SearchCond = value;
			}
		}

		public short SkipRecords { get{ return m_sSkipRecords; } set{ m_sSkipRecords = value;} }

		public short MaxRecords {	get{ return m_sMaxRecords; } set{ m_sMaxRecords = value;} }
		public short ResultCount { get{ return m_sResultCount; } set{ m_sResultCount = value;} }
		
		unsafe public LockBias Lock{ get{ return m_lock; } set{ m_lock = value;} }
		unsafe public ExtendedMode Mode{ get{ return m_mode; } set{ m_mode = value;} }
		public string Index{ get{ return m_Index; } set{ m_Index = value;} }

		unsafe public int Position 
		{
			get
			{
				if( m_nCurrentIndex >= m_sResultCount )
					return -1;

				sbyte * dataBuf;
				dataBuf = m_lpData + 2;
				for( int i=0; i<m_nCurrentIndex; i++ )
				{
					short cb = *(short *)dataBuf;
					dataBuf += 6;
					dataBuf += cb;
				}
				// Returns the 32-bit value stored just after the length in the current record's
				// header.
				return *(int*)(dataBuf + 2);
			}
		}

	}
}
