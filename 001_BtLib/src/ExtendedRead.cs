using System;
using System.Data;
using System.Runtime.InteropServices;

namespace BtLib
{
	public partial class Extended
	{
		/// <summary>
		/// The data buffer of the extended get: the request going out, the result coming back.
		/// </summary>
		private const int BufSize = 0xFFFF;
		private bool m_bRead;

		public Extended()
		{
		}

		unsafe internal Extended( _VBM_TABLE * pTable, string index )
		{
			m_pTable = pTable;
			m_Index = index;
		}

		/// <summary>
		/// Adds a field to extract; the result holds the fields in the order added.
		/// </summary>
		unsafe public void AddField( string name )
		{
			sbyte * psz = stackalloc sbyte[ 256 ];
			Module.StringToAnsi( name, psz, 256 );
			if( getFieldIDByName( m_pTable, psz ) < 0 )
				throw new BtLib.Exception( Exception.Errors.InvalidFieldName );
			llist * last = null;
			for( llist * p = m_first; p != null; p = p->pNext )
			{
				if( Module.strcmp( p->pData, psz ) == 0 )
					throw new BtLib.Exception( Exception.Errors.DuplicateFieldName );
				last = p;
			}
			llist * node = (llist*)Module.@new( (uint)sizeof( llist ) );
			if( node == null )
				throw new BtLib.Exception( Exception.Errors.OutOfMemroy );
			node->pData = Module.strdup( psz );
			node->pNext = null;
			if( last == null )
				m_first = node;
			else
				last->pNext = node;
			m_nFieldCount++;
		}

		unsafe private _VBM_FIELD * getField( sbyte * name )
		{
			return m_pTable->tFields.pField + getFieldIDByName( m_pTable, name );
		}

		/// <summary>
		/// The extended get (GetNextExtended): SkipRecords is the reject count, MaxRecords the
		/// record count, SearchCond the filter, and the added fields are extracted. The first read
		/// starts at the current record when Mode is UC, later reads after the last record examined.
		/// ResultCount is the number of records returned, and the first one is made current.
		/// </summary>
		unsafe public short Read( Operation op )
		{
			if( m_nFieldCount == 0 )
				throw new BtLib.Exception( Exception.Errors.NoFieldSpecified );
			if( m_lpData == null )
				m_lpData = (sbyte*)Module.calloc( BufSize + 1, 1 );
			if( m_lpData == null )
				throw new BtLib.Exception( Exception.Errors.OutOfMemroy );
			bool eg = m_mode == ExtendedMode.EG || m_bRead;
			byte * p = (byte*)m_lpData;
			p[ 2 ] = (byte)( eg ? 'E' : 'U' );
			p[ 3 ] = (byte)( eg ? 'G' : 'C' );
			*(ushort*)( p + 4 ) = (ushort)m_sSkipRecords;
			p += 8;
			*(ushort*)( m_lpData + 6 ) = (ushort)buildFilter( ref p );
			*(ushort*)p = (ushort)m_sMaxRecords;
			*(ushort*)( p + 2 ) = (ushort)m_nFieldCount;
			p += 4;
			for( llist * f = m_first; f != null; f = f->pNext, p += 4 )
			{
				*(ushort*)p = (ushort)getField( f->pData )->nSize;
				*(ushort*)( p + 2 ) = (ushort)getField( f->pData )->nOffset;
			}
			*(ushort*)m_lpData = (ushort)( p - (byte*)m_lpData );
			ushort len = BufSize;
			sbyte * key = stackalloc sbyte[ 256 ];
			short status = (short)Module.BTRCALL( (short)( (int)op + (int)m_lock ), m_pTable->nClientID, m_lpData, &len, key, 255, (sbyte)Record.getKeyNo( m_pTable, m_Index ) );
			m_bRead = true;
			m_sResultCount = RecordExsists( status ) ? *(short*)m_lpData : (short)0;
			m_nCurrentIndex = 0;
			Clear();
			if( m_sResultCount > 0 )
				MoveFirst();
			return status;
		}

		/// <summary>
		/// Writes the terms of SearchCond, "@Field op value" joined by "&amp;" (and) or "|" (or), op
		/// one of = &gt; &lt; &lt;&gt; &gt;= &lt;=, the value bare or quoted and padded with spaces to
		/// the field's width. Returns the number of terms.
		/// </summary>
		unsafe private int buildFilter( ref byte * p )
		{
			if( m_SearchCond == null || m_SearchCond.Trim().Length == 0 )
				return 0;
			IntPtr ptr = Marshal.StringToHGlobalAnsi( m_SearchCond );
			try
			{
				byte * s = (byte*)ptr;
				sbyte * name = stackalloc sbyte[ 256 ];
				sbyte * value = stackalloc sbyte[ 256 ];
				for( int n = 1; ; n++ )
				{
					s = (byte*)eatSpaces( (sbyte*)s );
					if( *s != '@' )
						throw new BtLib.Exception( Exception.Errors.InvalidSearchCond );
					s = getNameStrToken( s + 1, name, 255 );
					if( getFieldIDByName( m_pTable, name ) < 0 )
						throw new BtLib.Exception( Exception.Errors.InvalidFieldName );
					_VBM_FIELD * pField = getField( name );
					s = (byte*)eatSpaces( (sbyte*)s );
					byte op = 0;
					if( s[ 0 ] == '=' )
						op = 1;
					else if( s[ 0 ] == '<' && s[ 1 ] == '>' )
						op = 4;
					else if( s[ 0 ] == '>' )
						op = (byte)( s[ 1 ] == '=' ? 5 : 2 );
					else if( s[ 0 ] == '<' )
						op = (byte)( s[ 1 ] == '=' ? 6 : 3 );
					if( op == 0 )
						throw new BtLib.Exception( Exception.Errors.InvalidOperator );
					s += op >= 4 ? 2 : 1;
					s = getStrToken( (byte*)eatSpaces( (sbyte*)s ), value, 255 );
					if( Module.strlen( value ) > pField->nSize )
						throw new BtLib.Exception( Exception.Errors.InvalidSearchCond );
					Module.PadBuffer( value, pField->nSize );
					p[ 0 ] = (byte)pField->nDataType;
					*(ushort*)( p + 1 ) = (ushort)pField->nSize;
					*(ushort*)( p + 3 ) = (ushort)pField->nOffset;
					p[ 5 ] = (byte)( op + ( m_IgnoreCase ? 32 : 0 ) );
					p[ 6 ] = 0;
					Module.memcpy( p + 7, value, (uint)pField->nSize );
					byte * conn = p + 6;
					p += 7 + pField->nSize;
					s = (byte*)eatSpaces( (sbyte*)s );
					if( *s == 0 )
						return n;
					if( *s == '&' )
						*conn = 1;
					else if( *s == '|' )
						*conn = 2;
					else
						throw new BtLib.Exception( Exception.Errors.InvalidSearchCond );
					s++;
				}
			}
			finally
			{
				Marshal.FreeHGlobal( ptr );
			}
		}

		/// <summary>
		/// Fills this table from one result record: field name to its string value, in the order
		/// the fields were added.
		/// </summary>
		unsafe private void buildCollection( sbyte * pRec )
		{
			Clear();
			for( llist * f = m_first; f != null; f = f->pNext )
			{
				int size = getField( f->pData )->nSize;
				base[ new string( f->pData ) ] = Module.FieldToString( pRec, size );
				pRec += size;
			}
		}

		unsafe private DataTable GetDataTable()
		{
			DataTable dt = new DataTable( new string( m_pTable->__Caption ) );
			for( llist * f = m_first; f != null; f = f->pNext )
				dt.Columns.Add( GetDataColumn( getField( f->pData ) ) );
			return dt;
		}

		unsafe private void add2DataSet( DataSet pDs, sbyte * pRec )
		{
			DataTable dt = pDs.Tables[ new string( m_pTable->__Caption ) ];
			if( dt == null )
				pDs.Tables.Add( dt = GetDataTable() );
			buildCollection( pRec );
			DataRow row = dt.NewRow();
			foreach( DataColumn dc in dt.Columns )
				row[ dc ] = this[ dc.ColumnName ];
			dt.Rows.Add( row );
		}
	}
}
