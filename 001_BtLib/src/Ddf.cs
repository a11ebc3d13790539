/*
 * Keeps three zero-filled 128-byte native position blocks, one each for the file, index and field
 * handles passed to Module.BTRCALL, along with a directory and an owner name held as managed
 * strings. Both constructors allocate the blocks first, so every later engine call has a block to
 * use. Only the constructor that takes a directory goes on to call Load. The other helpers edit
 * NUL-terminated ANSI buffers in place, and the format setters pass their values straight to
 * Module without storing anything here.
 */
using System;
using System.Runtime.InteropServices;

namespace BtLib
{
	/// <summary>
	/// Summary description for VBMDdf.
	/// </summary>
	public partial class Ddf
	{
		private string m_ddfDir;
		private string m_ownerName;
		unsafe private _VBM_DB * m_pDb;
		unsafe private sbyte * m_Pb4File;
		unsafe private sbyte * m_Pb4Index;
		unsafe private sbyte * m_Pb4Field;
		private bool m_bLoaded;

		/// <summary>
		/// The statuses are OR-ed together, so a nonzero result shows that some close failed but
		/// not which code it returned; status 3 is forgiven only for the index close.
		/// </summary>
		unsafe int DDFClose()
		{
			int status = 0;
			status |= Module.BTRCALL( (short)(_BTRIEVE.B_CLOSE), m_Pb4File, null, null, null, 0, 0 );
			status |= Module.BTRCALL( (short)(_BTRIEVE.B_CLOSE), m_Pb4Field, null, null, null, 0, 0 );
			int temp = Module.BTRCALL( (short)(_BTRIEVE.B_CLOSE), m_Pb4Index, null, null, null, 0, 0 );
			if( temp == 3 )
				temp = 0;	// if file is not opened, it doesn't mean error condition.
			status |= temp;
			return status;
		}
		/// <summary>
		/// Overwrites the first trailing space with a NUL and returns the same pointer, so "AB  "
		/// with len 4 becomes "AB". An all-space buffer is left untouched.
		/// </summary>
		unsafe private sbyte * Strip( sbyte * psz, int len )
		{
			sbyte * pszL = psz + len -1;
			while( len > 0 && *pszL == ' ' )
			{
				 len --;
				 pszL --;
			}
			if( len > 0 )
			{
				*(pszL+1) = (sbyte)0;
				return psz;
			}
			return psz;
		}
		/// <summary>
		/// Passes code page 0 and a terminated input (-1), and caps the output at 4 bytes.
		/// </summary>
		unsafe private void ConvertToAnsi( ushort * szW, sbyte * achA )
		{
			Module.WideCharToMultiByte( 0, 0, szW, -1, achA, 4, null, null );
		}
		/// <summary>
		/// Cuts at the first space within nMax bytes, so an inner space also ends the string: "A B"
		/// becomes "A".
		/// </summary>
		unsafe private void TrimString( sbyte * psz, int nMax )
		{
			sbyte* psz2 = (sbyte*)psz;
			for( int i=0; i<nMax; i++, psz2++ )
			{
				if( *psz2 == ' ')
				{
					*psz2 = (sbyte)0;
					break;
				}
			}
		}

		unsafe public string DDFDir
		{
			get
			{
				return m_ddfDir;
			}
			set
			{
				m_ddfDir = value;
			}
		}

		unsafe public string OwnerName
		{
			get
			{
				return m_ownerName;
			}
			set
			{
				m_ownerName = value;
			}
		}

		/// <summary>
		/// Write-only; the value is kept by Module, not by this instance.
		/// </summary>
		unsafe public bool FillSpace
		{
			set
			{
				Module.SetFillSpace( value );
			}
		}
		unsafe public short DateType
		{
            set
			{
				Module.SetDateType( value );
			}
		}
		unsafe public short SignNibble
		{
            set
			{
				Module.SetSignNibble( value );
			}
		}
		unsafe public short FloatSize
		{
            set
			{
				Module.SetFloatSize( value );
			}
		}

		unsafe public Ddf( string DdfDir )
		{
			m_bLoaded = false;
			m_pDb = (_VBM_DB*)0;
			m_Pb4File = (sbyte*)0;
			m_Pb4Index = (sbyte*)0;
			m_Pb4Field = (sbyte*)0;
			m_ddfDir = DdfDir;
			allocatePosBlock();
			string.Copy( DdfDir );
			Load();
		}
		unsafe public Ddf()
		{
			m_bLoaded = false;
			m_pDb = (_VBM_DB*)0;
			m_Pb4File = (sbyte*)0;
			m_Pb4Index = (sbyte*)0;
			m_Pb4Field = (sbyte*)0;
			m_ddfDir = null;
			allocatePosBlock();
		}

		/// <summary>
		/// If any of the three allocations fails, OutOfMemroy is thrown.
		/// </summary>
		unsafe private void allocatePosBlock()
		{
			m_Pb4File = (sbyte *)Module.calloc( 128, 1 );
			m_Pb4Index = (sbyte *)Module.calloc( 128, 1 );
			m_Pb4Field = (sbyte *)Module.calloc( 128, 1 );
			if( m_Pb4File == (sbyte*)0 ||
				m_Pb4Index == (sbyte*)0 ||
				m_Pb4Field == (sbyte*)0 )
			{
				throw new BtLib.Exception { ErrorCode = Exception.Errors.OutOfMemroy };
			}
		}

		unsafe private void freePosBlock()
		{
			if( m_Pb4File !=(sbyte *)0 )
				Module.free( (void*)m_Pb4File );
			if( m_Pb4Index !=(sbyte *)0 )
				Module.free( (void*)m_Pb4Index );
			if( m_Pb4Field !=(sbyte *)0 )
				Module.free( (void*)m_Pb4Field );
		}

		/// <summary>
		/// The result always starts as an empty string, so null input leaves "". A string needs
		/// fewer bytes than bufSize to leave room for the NUL: with bufSize 9, an 8-byte string
		/// fits and a 9-byte one throws StringConversion.
		/// </summary>
		unsafe private void convertString( string s, sbyte * result, int bufSize )
		{
			*result  = 0;
			if( s == null )
				return;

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
					throw new BtLib.Exception { ErrorCode = Exception.Errors.StringConversion };
				}
				Marshal.FreeHGlobal( ptrString );
			}
		}

		public void Unload()
		{
			freeDdfInfo();
		}
	}
}
