/*
 * Loads a Btrieve data dictionary into unmanaged memory under m_pDb and hands out per-table copies
 * of it as Records. Load opens FILE.DDF and FIELD.DDF, plus INDEX.DDF when it opens, and walks
 * each one with DDFRead, which passes every record to a delegate. FILE.DDF must be read first,
 * because the field and index delegates find their table by file id through findTable. Every
 * per-table array grows one zeroed element at a time through grow. After the files are closed,
 * each table's record length is computed and the dictionary is marked loaded. freeDdfInfo releases
 * everything, and GetRecord works only while the dictionary is loaded.
 */
using System;
using System.IO;

namespace BtLib
{
	public partial class Ddf
	{
		unsafe private int DDFOpen( sbyte * pPb, string fileName )
		{
			sbyte * path = stackalloc sbyte[ 260 ];
			sbyte * owner = stackalloc sbyte[ 9 ];
			convertString( Path.Combine( m_ddfDir, fileName ), path, 260 );
			convertString( m_ownerName, owner, 9 );
			// The length counts the terminating NUL, so an owner of "ABC" gives 4.
			ushort len = (ushort)( Module.strlen( owner ) + 1 );
			// -2: read-only.
			return Module.BTRCALL( (short)_BTRIEVE.B_OPEN, pPb, owner, &len, path, 255, -2 );
		}

		/// <summary>
		/// Walks a dictionary file by its key 0 and hands each record to add; end of file is the
		/// only status that ends the walk without error.
		/// </summary>
		unsafe private void DDFRead( sbyte * pPb, Action<IntPtr> add )
		{
			sbyte * rec = stackalloc sbyte[ 256 ];
			sbyte * key = stackalloc sbyte[ 256 ];
			int status;
			short op = (short)_BTRIEVE.B_GET_FIRST;
			while( true )
			{
				// Reset on every pass, because the engine writes the returned record length back
				// into len.
				ushort len = 255;
				// Clearing the buffer keeps bytes from a longer earlier record out of a shorter
				// one and leaves byte 255 zero.
				Module.memset( rec, 0, 256 );
				status = Module.BTRCALL( op, pPb, rec, &len, key, 255, 0 );
				if( status != 0 )
					break;
				add( (IntPtr)rec );
				op = (short)_BTRIEVE.B_GET_NEXT;
			}
			// An empty file ends at once with status 9 from GET_FIRST: no records are added and no
			// error is raised.
			if( status != 9 )
				throw new BtLib.Exception( Exception.Errors.DdfReadError );
		}

		/// <summary>
		/// A FIELD or INDEX entry whose file id has no FILE.DDF entry throws DdfInvalid.
		/// </summary>
		unsafe private _VBM_TABLE * findTable( int fileId )
		{
			for( int i = 0; i < m_pDb->nTables; i++ )
			{
				if( m_pDb->pTable[ i ].nFileID == fileId )
					return m_pDb->pTable + i;
			}
			throw new BtLib.Exception( Exception.Errors.DdfInvalid );
		}

		/// <summary>
		/// Grows an array of count elements of size bytes by one zeroed element.
		/// </summary>
		unsafe private static void * grow( void * p, int count, int size )
		{
			// For example, count 3 and size 64 reallocate to 256 bytes and zero bytes 192 to 255.
			// Because realloc of null allocates, the first call needs no separate allocation.
			p = Module.realloc( p, (uint)( ( count + 1 ) * size ) );
			if( p == null )
				throw new BtLib.Exception( Exception.Errors.OutOfMemroy );
			Module.memset( (sbyte*)p + count * size, 0, (uint)size );
			return p;
		}

		/// <summary>
		/// Loads the dictionary of DDFDir. FILE.DDF: Xf$Id u16, Xf$Name char[20], Xf$Loc char[64].
		/// FIELD.DDF: Xe$Id u16, Xe$File u16, Xe$Name char[20], Xe$DataType u8, Xe$Offset u16,
		/// Xe$Size u16, Xe$Dec u8; an entry of type 255 names an index, its key number in Xe$Offset.
		/// INDEX.DDF, optional: Xi$File u16, Xi$Field u16, Xi$Number u16, Xi$Part u16, Xi$Flags u16.
		/// </summary>
		unsafe private void Load()
		{
			if( m_bLoaded )
				throw new BtLib.Exception( Exception.Errors.DdfAlreadyLoaded );
			// calloc leaves nTables at 0 and pTable null, which is the starting state grow
			// expects.
			m_pDb = (_VBM_DB*)Module.calloc( (uint)sizeof( _VBM_DB ), 1 );
			if( m_pDb == (_VBM_DB*)0 )
				throw new BtLib.Exception( Exception.Errors.OutOfMemroy );
			// If FILE.DDF fails to open, FIELD.DDF is not tried; DDFClose runs before the throw
			// either way.
			if( DDFOpen( m_Pb4File, "FILE.DDF" ) != 0 || DDFOpen( m_Pb4Field, "FIELD.DDF" ) != 0 )
			{
				DDFClose();
				throw new BtLib.Exception( Exception.Errors.DdfOpenError );
			}
			// INDEX.DDF is optional: if it fails to open, the index info is simply skipped.
			bool hasIndex = DDFOpen( m_Pb4Index, "INDEX.DDF" ) == 0;
			try
			{
				DDFRead( m_Pb4File, delegate( IntPtr p )
				{
					sbyte * rec = (sbyte*)p;
					m_pDb->pTable = (_VBM_TABLE*)grow( m_pDb->pTable, m_pDb->nTables, sizeof( _VBM_TABLE ) );
					_VBM_TABLE * t = m_pDb->pTable + m_pDb->nTables++;
					// Xf$Id is at 0, the name at 2 and the location at 22. The caption and file
					// name fields are one byte longer than what is copied, and grow zeroed them,
					// so each stays NUL-terminated.
					t->nFileID = *(short*)rec;
					Module.memcpy( t->__Caption, rec + 2, 20 );
					Strip( t->__Caption, 20 );
					Module.memcpy( t->_filename, rec + 22, 64 );
					Strip( t->_filename, 64 );
				} );
				DDFRead( m_Pb4Field, delegate( IntPtr p )
				{
					byte * rec = (byte*)p;
					_VBM_TABLE * t = findTable( *(ushort*)( rec + 2 ) );
					// Entries of type 255 go to tIndexes, where nOffset carries the key number
					// that getKeyNo returns.
					_VBM_FIELDS * fields = rec[ 24 ] == 255 ? &t->tIndexes : &t->tFields;
					fields->pField = (_VBM_FIELD*)grow( fields->pField, fields->nFields, sizeof( _VBM_FIELD ) );
					_VBM_FIELD * f = fields->pField + fields->nFields;
					Module.memcpy( f->szName, rec + 4, 20 );
					Strip( f->szName, 20 );
					f->nDataType = rec[ 24 ];
					f->nOffset = *(short*)( rec + 25 );
					f->nSize = *(short*)( rec + 27 );
					f->nDec = rec[ 29 ];
					if( rec[ 24 ] != 255 )
					{
						// This grows with tFields' count, so pFieldInfo stays parallel to tFields,
						// entry for entry; index entries get no field info.
						t->pFieldInfo = (_FIELD_INFO*)grow( t->pFieldInfo, fields->nFields, sizeof( _FIELD_INFO ) );
						_FIELD_INFO * fi = t->pFieldInfo + fields->nFields;
						fi->nFile = t->nFileID;
						fi->nId = *(short*)rec;
						fi->nDataType = f->nDataType;
						fi->nOffset = f->nOffset;
						fi->nSize = f->nSize;
						fi->nDec = f->nDec;
					}
					// The count rises only after both arrays are filled, so both grow calls used
					// the same old count.
					fields->nFields++;
				} );
				if( hasIndex )
				{
					DDFRead( m_Pb4Index, delegate( IntPtr p )
					{
						ushort * rec = (ushort*)p;
						_VBM_TABLE * t = findTable( rec[ 0 ] );
						t->pIndexInfo = (_INDEX_INFO*)grow( t->pIndexInfo, t->nIndexInfo, sizeof( _INDEX_INFO ) );
						_INDEX_INFO * ii = t->pIndexInfo + t->nIndexInfo++;
						ii->nFile = rec[ 0 ];
						ii->nFieldId = rec[ 1 ];
						ii->nKeyNo = rec[ 2 ];
						ii->nPart = rec[ 3 ];
						// Flag bits: 1 duplicates, 2 modifiable, 8 null key, 16 segmented. Bit 64
						// clears bAscend. True is stored as -1.
						ii->bDup = ( rec[ 4 ] & 1 ) != 0 ? -1 : 0;
						ii->bModify = ( rec[ 4 ] & 2 ) != 0 ? -1 : 0;
						ii->bAscend = ( rec[ 4 ] & 64 ) != 0 ? 0 : -1;
						ii->bNullKey = ( rec[ 4 ] & 8 ) != 0 ? -1 : 0;
						ii->bSegment = ( rec[ 4 ] & 16 ) != 0 ? -1 : 0;
					} );
				}
			}
			finally
			{
				// The dictionary files are closed whether the reads finish or throw.
				DDFClose();
			}
			for( int i = 0; i < m_pDb->nTables; i++ )
			{
				_VBM_TABLE * t = m_pDb->pTable + i;
				// The record length comes from the data fields only, after all of them are known.
				t->nDataSize = Module.GetFixedRecordLength( t->pFieldInfo, t->tFields.nFields );
			}
			// This is set last, so a load that throws leaves GetRecord refusing with DdfNotLoaded.
			m_bLoaded = true;
		}

		unsafe private void freeDdfInfo()
		{
			// With nothing allocated this returns at once, so repeated calls do nothing.
			if( m_pDb == (_VBM_DB*)0 )
				return;
			for( int i = 0; i < m_pDb->nTables; i++ )
			{
				_VBM_TABLE * t = m_pDb->pTable + i;
				Module.free( t->tFields.pField );
				Module.free( t->tIndexes.pField );
				Module.free( t->pFieldInfo );
				Module.free( t->pIndexInfo );
			}
			Module.free( m_pDb->pTable );
			Module.free( m_pDb );
			m_pDb = (_VBM_DB*)0;
			m_bLoaded = false;
		}

		/// <summary>
		/// A new Record on the table, with its own position block and a record buffer of blanks.
		/// </summary>
		unsafe public Record GetRecord( string tableName )
		{
			if( !m_bLoaded )
				throw new BtLib.Exception( Exception.Errors.DdfNotLoaded );
			for( int i = 0; i < m_pDb->nTables; i++ )
			{
				_VBM_TABLE * t = m_pDb->pTable + i;
				// The comparison is exact and case-sensitive.
				if( new string( t->__Caption ) != tableName )
					continue;
				// The struct copy shares the dictionary's field and index arrays, while the
				// position block and record buffer belong to the copy.
				_VBM_TABLE * pTable = (_VBM_TABLE*)Module.calloc( (uint)sizeof( _VBM_TABLE ), 1 );
				if( pTable == (_VBM_TABLE*)0 )
					throw new BtLib.Exception( Exception.Errors.OutOfMemroy );
				*pTable = *t;
				pTable->pRec = (sbyte*)Module.calloc( (uint)t->nDataSize + 1, 1 );
				if( pTable->pRec == (sbyte*)0 )
					throw new BtLib.Exception( Exception.Errors.OutOfMemroy );
				// String fields become spaces (32); every other type stays zero. For example, a
				// string field at offset 4 of size 6 fills bytes 4 to 9.
				for( int j = 0; j < t->tFields.nFields; j++ )
				{
					_VBM_FIELD * f = t->tFields.pField + j;
					if( f->nDataType == (short)BtrieveTypes.@string )
						Module.memset( pTable->pRec + f->nOffset, 32, (uint)f->nSize );
				}
				return new Record( pTable, m_ddfDir, m_ownerName );
			}
			throw new BtLib.Exception( Exception.Errors.InvalidTableName );
		}
	}
}
