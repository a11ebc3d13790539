/*
 * Exposes a native table through its _VBM_TABLE. Field descriptors become DataColumns and
 * DataTables, and the current record buffer pRec is copied to and from caller structures of
 * nDataSize bytes. Delete acts on the position block in nClientID. The open settings (index, open
 * mode, file flag, page size defaulting to 1024, null key value and lock) are only stored here.
 * GetExtended gives the same table pointer and index name to a new Extended, so both work on one
 * native table.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Data;

namespace BtLib
{
	/// <summary>
	/// Summary description for Record.
	/// </summary>
	public partial class Record : Hashtable
	{
		//==========
		// Variable
		//==========
		unsafe private _VBM_TABLE *	m_pTable;
		private string	m_Index;
		private short m_sKeyNo = 0;
        private short m_openMode = 0;
		private short m_sFileFlag = 0;
		private short m_sPageSize = 1024;
		private LockBias m_lock;
		private byte	m_ucNullKeyValue = 0;

		/// <summary>
		/// The contract is the same as in Ddf: the result starts as an empty string, and a string
		/// must take fewer bytes than bufSize.
		/// </summary>
		unsafe private void convertString( string s, sbyte * result, int bufSize )
		{
			unsafe
			{
				*result  = 0;
			}
			if( s == null )
				return;

			unsafe
			{
				IntPtr	ptrString = Marshal.StringToHGlobalAnsi( s );
				sbyte * lpString;

				if( ptrString != (IntPtr)0 )
				{
					lpString = (sbyte *)ptrString.ToPointer();
					if( Module.strlen( lpString ) < bufSize )
					{
						Module.strcpy( result, lpString );
					}
					else
					{
						throw new BtLib.Exception { ErrorCode = BtLib.Exception.Errors.StringConversion };
					}
					Marshal.FreeHGlobal( ptrString );
				}
			}
		}

		unsafe public short Delete()
		{
			short status=0;
			// No data or key buffer is passed, so the engine removes whichever record the position
			// block currently points at.
			status= (short)Module.BTRCALL( (short)(_BTRIEVE.B_DELETE), m_pTable->nClientID, null, null, null, 0, 0 );
			return status;
		}

		unsafe public Extended GetExtended()
		{
			Extended ext=null;
			ext = new Extended( m_pTable, m_Index );

			return ext;
		}

		/// <summary>
		/// Field descriptors sit 64 bytes apart, and the name at the start of each slot becomes
		/// both the column name and the caption.
		/// </summary>
		unsafe public DataColumn GetDataColumn( int index )
		{
			DataColumn dc = null;
			if( index < 0 || index >= m_pTable->tFields.nFields )
			{
				throw new BtLib.Exception { ErrorCode = BtLib.Exception.Errors.InvalidParameter };
			}

			dc = new DataColumn();
			dc.DataType = Module.GetFieldType( (_VBM_FIELD*)((sbyte*)m_pTable->tFields.pField + index * 64) );
            dc.ColumnName = new string((sbyte*)m_pTable->tFields.pField + index * 64);
            dc.Caption = new string((sbyte*)m_pTable->tFields.pField + index * 64);
			return dc;
		}

		unsafe public DataTable GetDataTable( string [] colNames )
		{
			int i;
			DataTable dt=null;
			string temp = null;
			dt = null;
			temp = new string(m_pTable->__Caption );
			dt = new DataTable( temp );
			// Columns follow the table's field order, not the order of colNames.
			for( i=0; i< m_pTable->tFields.nFields; i++ )
			{
				if( isContained( (sbyte*)m_pTable->tFields.pField + i * 64, colNames ) )
				    dt.Columns.Add( GetDataColumn( i ) );

			}
			return dt;
		}

		// Specify all fields
		unsafe public DataTable GetDataTable()
		{
			int i;
			DataTable dt=null;
			string temp = null;
			dt = null;
			temp = new string( m_pTable->__Caption );
			dt = new DataTable( temp );
			for( i=0; i< m_pTable->tFields.nFields; i++ )
			{
				dt.Columns.Add( GetDataColumn( i ) );

			}
			return dt;
		}

		unsafe public  void GetData( IntPtr pStructure )
		{
			// Copies nDataSize bytes, so pStructure must hold at least that many; with no table,
			// nothing is copied.
			if( m_pTable != null )
				Module.memcpy( pStructure.ToPointer(), m_pTable->pRec, (uint)m_pTable->nDataSize );
		}

		unsafe public  void SetData( IntPtr pStructure )
		{
			if( m_pTable != null )
				Module.memcpy( m_pTable->pRec, pStructure.ToPointer(), (uint)m_pTable->nDataSize );
		}

		unsafe public int GetRecordLength()
		{
			if( m_pTable == null )
				return 0;

			return m_pTable->nDataSize;
		}

		public string Index{ get{ return m_Index; } set{ m_Index = value;} }
		public short OpenMode{ get{ return m_openMode; } set{ m_openMode = value;} }
		public bool IsOpen
		{
			get
			{
				unsafe
				{
					// m_pTable is checked for null, as in GetData and SetData.
					if( m_pTable != null && m_pTable->__OpenFlag != 0 )
						return true;
				
					return false;
				}
			}
		}
		public LockBias Lock{ get{ return m_lock; } set{ m_lock = value;} }

		public short FileFlag{ get{ return m_sFileFlag; } set{ m_sFileFlag = value;} }
		public byte NullKeyValue{ get{ return m_ucNullKeyValue; } set{ m_ucNullKeyValue = value;} }
		public short PageSize{ get{ return m_sPageSize; } set{ m_sPageSize = value;} }
		unsafe public string DataFileName 
		{ 
			get
			{
				ushort * tmp;
				int dwLen = 65;
				// calloc(2, 130) gives 260 zeroed bytes, room for 130 wide characters.
				tmp = (ushort*)Module.calloc( 2, (uint)(dwLen * 2) );
				if( tmp == (ushort*)0 )
				{
					throw new BtLib.Exception { ErrorCode = Exception.Errors.OutOfMemroy };
				}
				Module.AnsiToWide( m_pTable->_filename, tmp );
				string result = new string( (char*)tmp );
				Module.free( tmp );
				return result;
			}
			set
			{
				IntPtr ptr = Marshal.StringToHGlobalAnsi( value );
				sbyte * p;
				p = (sbyte *)ptr.ToPointer();
				// Names of up to 64 ANSI bytes are accepted. The check counts the converted bytes,
				// not the characters.
				if( Module.strlen( p ) > 64 )
				{
					throw new BtLib.Exception { ErrorCode = Exception.Errors.InvalidFieldName };
				}
				Module.strcpy( m_pTable->_filename, p );
				Marshal.FreeHGlobal( ptr );
			}
		}
	}
}
