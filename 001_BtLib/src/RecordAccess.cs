using System;
using System.IO;

namespace BtLib
{
	public partial class Record
	{
		private string m_ddfDir;
		private string m_ownerName;

		public Record()
		{
		}

		unsafe internal Record( _VBM_TABLE * pTable, string ddfDir, string ownerName )
		{
			m_pTable = pTable;
			m_ddfDir = ddfDir;
			m_ownerName = ownerName;
		}

		/// <summary>
		/// Opens the table's data file (FILE.DDF's location, taken from the dictionary folder when
		/// relative) with the owner name and OpenMode.
		/// </summary>
		unsafe public short Open()
		{
			sbyte * path = stackalloc sbyte[ 260 ];
			sbyte * owner = stackalloc sbyte[ 9 ];
			string name = new string( m_pTable->_filename );
			if( m_ddfDir != null && !Path.IsPathRooted( name ) )
				name = Path.Combine( m_ddfDir, name );
			convertString( name, path, 260 );
			convertString( m_ownerName, owner, 9 );
			ushort len = (ushort)( Module.strlen( owner ) + 1 );
			short status = (short)Module.BTRCALL( (short)_BTRIEVE.B_OPEN, m_pTable->nClientID, owner, &len, path, 255, (sbyte)m_openMode );
			if( status == 0 )
				m_pTable->__OpenFlag = 1;
			return status;
		}

		unsafe public short Close()
		{
			short status = (short)Module.BTRCALL( (short)_BTRIEVE.B_CLOSE, m_pTable->nClientID, null, null, null, 0, 0 );
			m_pTable->__OpenFlag = 0;
			return status;
		}

		/// <summary>
		/// A get on the key named by Index: the key is taken from the record's fields, and on
		/// success the record and the position are the one found.
		/// </summary>
		unsafe public short Read( Operation op )
		{
			sbyte * key = stackalloc sbyte[ 256 ];
			ushort len = (ushort)m_pTable->nDataSize;
			m_sKeyNo = getKeyNo( m_pTable, m_Index );
			int n = 0;
			for( int part = 0; ; part++ )
			{
				_INDEX_INFO * pIndex = null;
				for( int i = 0; i < m_pTable->nIndexInfo && pIndex == null; i++ )
				{
					if( m_pTable->pIndexInfo[ i ].nKeyNo == m_sKeyNo && m_pTable->pIndexInfo[ i ].nPart == part )
						pIndex = m_pTable->pIndexInfo + i;
				}
				if( pIndex == null )
					break;
				int size = Module.GetKeyFieldSize( m_pTable->pFieldInfo, pIndex, m_pTable->tFields.nFields );
				if( n + size > 255 )
					throw new BtLib.Exception( Exception.Errors.InvalidKey );
				Module.memcpy( key + n, m_pTable->pRec + Module.GetKeyFieldOffset( m_pTable->pFieldInfo, pIndex, m_pTable->tFields.nFields ), (uint)size );
				n += size;
			}
			return (short)Module.BTRCALL( (short)( (int)op + (int)m_lock ), m_pTable->nClientID, m_pTable->pRec, &len, key, 255, (sbyte)m_sKeyNo );
		}

		/// <summary>
		/// Insert, or Update of the record at the current position.
		/// </summary>
		unsafe public short Write( Operation op )
		{
			if( op != Operation.Insert && op != Operation.Update )
				throw new BtLib.Exception( Exception.Errors.InvalidOperation );
			sbyte * key = stackalloc sbyte[ 256 ];
			ushort len = (ushort)m_pTable->nDataSize;
			m_sKeyNo = getKeyNo( m_pTable, m_Index );
			return (short)Module.BTRCALL( (short)op, m_pTable->nClientID, m_pTable->pRec, &len, key, 255, (sbyte)m_sKeyNo );
		}

		/// <summary>
		/// The key number of a named index of the table; no name is key 0.
		/// </summary>
		unsafe internal static short getKeyNo( _VBM_TABLE * pTable, string index )
		{
			if( string.IsNullOrEmpty( index ) )
				return 0;
			for( int i = 0; i < pTable->tIndexes.nFields; i++ )
			{
				if( new string( pTable->tIndexes.pField[ i ].szName ) == index )
					return pTable->tIndexes.pField[ i ].nOffset;
			}
			throw new BtLib.Exception( Exception.Errors.InvalidKey );
		}

		unsafe private _VBM_FIELD * getField( object name )
		{
			for( int i = 0; m_pTable != null && i < m_pTable->tFields.nFields; i++ )
			{
				_VBM_FIELD * pField = m_pTable->tFields.pField + i;
				if( new string( pField->szName ) == name as string )
				{
					if( pField->nDataType != (short)BtrieveTypes.@string )
						throw new BtLib.Exception( Exception.Errors.DataTypeNotSupported );
					return pField;
				}
			}
			throw new BtLib.Exception( Exception.Errors.InvalidFieldName );
		}

		/// <summary>
		/// A field of the record buffer by name: read as a string without its trailing spaces, set
		/// from a string padded with spaces to the field's width (a longer one throws
		/// StringConversion).
		/// </summary>
		unsafe public override object this[ object key ]
		{
			get
			{
				_VBM_FIELD * pField = getField( key );
				return Module.FieldToString( m_pTable->pRec + pField->nOffset, pField->nSize );
			}
			set
			{
				_VBM_FIELD * pField = getField( key );
				sbyte * tmp = stackalloc sbyte[ pField->nSize + 1 ];
				Module.memset( tmp, 0, (uint)pField->nSize + 1 );
				convertString( value == null ? null : value.ToString(), tmp, pField->nSize + 1 );
				Module.PadWithSpaces( tmp, pField->nSize );
				Module.memcpy( m_pTable->pRec + pField->nOffset, tmp, (uint)pField->nSize );
			}
		}

		unsafe private bool isContained( sbyte * name, string [] colNames )
		{
			return colNames == null || Array.IndexOf( colNames, new string( name ) ) >= 0;
		}
	}
}
