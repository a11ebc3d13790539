/*
 * Static helpers that move data between managed values and the engine's native forms. They cover
 * an ANSI round trip for strings, a pass-through engine call on pinned arrays, NUL-to-space
 * padding, and 4-byte date and time encodings. The Get and Set methods for each encoding mirror
 * one another.
 */
using System;
using System.Runtime.InteropServices;

namespace BtLib
{
	/// <summary>
	/// Summary description for VBMNative.
	/// </summary>
	public class Native
	{
		/// <summary>
		/// Returns the string after converting it to the system ANSI code page and back, so
		/// characters that code page lacks come back changed. It returns null if the allocation
		/// fails.
		/// </summary>
		public static unsafe string Trim( string srcString )
		{
			sbyte * pszA;

			IntPtr hostNameByte;
			string szW = null;

			pszA = (sbyte*)Module.calloc( (uint)(srcString.Length + 1), 2 );
			if( pszA == (sbyte*)0 )
				return null;
			hostNameByte = Marshal.StringToHGlobalAnsi( srcString );
			sbyte * pszTemp;
			pszTemp = (sbyte *)hostNameByte.ToPointer();	
			Module.strcpy( pszA, pszTemp );
			Marshal.FreeHGlobal( new IntPtr( pszTemp ) );
			szW = new string( pszA );
			Module.free( pszA );
			return szW;
		}

		/// <summary>
		/// Passes an operation with the caller's buffers straight to the engine.
		/// </summary>
		public static unsafe short BtrCall( Operation op, byte[] posBlock, byte[] dataBuffer, ref short dataLength, byte[] keyBuffer, short keyLength, short keyNumber )
		{
			// A null array pins as a null pointer, so buffers that are not needed can be passed as
			// null.
			fixed( byte * pPos = posBlock, pData = dataBuffer, pKey = keyBuffer )
			{
				// dataLength goes in as an unsigned 16-bit length, and the length the engine
				// returns is written back to it.
				ushort len = (ushort)dataLength;
				short status = (short)Module.BTRCALL( (short)op, pPos, pData, &len, pKey, (byte)keyLength, (sbyte)keyNumber );
				dataLength = (short)len;
				return status;
			}
		}

		/// <summary>
		/// Both offsets are inclusive, so offsets 4 and 7 check four bytes.
		/// </summary>
		public static unsafe void FixString( IntPtr ptr, short offsetFrom, short offsetTo )
		{
			sbyte * p = (sbyte*)ptr.ToPointer();
			for( int i=offsetFrom;  i<=offsetTo; i++ )
			{
				if( *(p+i) == 0 )
					*(p+i) = 32;
			}
		}

		public static unsafe byte[] GetBytes( System.DateTime d, BtrieveTypes targetType )
		{
			// a copy of date
			byte[] bResult = null;

			if( targetType == BtrieveTypes.date )
				return GetBytes( d );
			
			// a copy of time
			if( targetType == BtrieveTypes.time )
			{
				bResult = new byte[ 0x0004];
				bResult.Initialize();
				
				SetTime( d, bResult, 0 );
				return bResult;
			}
			throw new BtLib.Exception { ErrorCode = BtLib.Exception.Errors.DataConversion };
		}

		/// <summary>
		/// The layout is day, month, then the year's low byte and high byte: a year of 2000
		/// (0x07D0) is stored as 0xD0, 0x07.
		/// </summary>
		public static unsafe byte[] GetBytes( System.DateTime d )
		{
			byte[] bResult = null;
			short dt;

			bResult = new byte[ 0x0004];
			bResult.Initialize();
			dt = (short)d.Year;
			bResult[2] = (byte)(dt & 0xff);
			bResult[3] = (byte)(dt >> 8);
			bResult[1] = (byte)d.Month;
			bResult[0] = (byte)d.Day;

			return bResult;
		}

		public static unsafe System.DateTime GetDate( byte[] b, int offset )
		{
			int year, month, day;
			year = b[ offset + 3 ] * 256 + b[ offset + 2 ];
			month = b[ offset + 1 ];
			day = b[ offset ];
			// A zero month or day makes the DateTime constructor throw.
			System.DateTime dt = new System.DateTime( year, month, day );
			
			return dt;
		}

		public static unsafe System.DateTime GetTime( byte[] b, int offset )
		{
			int minute;
			int hour;
			int second;
			int hun;
			System.DateTime dt;

			// The date part comes from the current local date; only the time of day is read from
			// the bytes.
			dt = System.DateTime.Now;
			hun = b[ offset + 0 ];
			second = b[ offset + 1 ];
			minute = b[ offset + 2 ];
			hour = b[ offset + 3 ];
			// The first byte holds hundredths of a second and is scaled to milliseconds.
			dt = new DateTime( dt.Year, dt.Month, dt.Day, hour, minute, second, hun * 10 );
			return dt;
		}

		public static unsafe bool GetBoolean( byte[] b, int offset )
		{
			bool bResult;
			if( b[offset] == 0 )
				bResult = false;
			else
				bResult = true;
			return bResult;
		}

		public static unsafe void SetDate( System.DateTime dt, byte[] b, int offset )
		{
			short temp = (short)dt.Year;
			b[ offset + 2 ] = (byte)( temp & 0xff );
			b[ offset + 3 ] = (byte)( temp >> 8  );
			b[ offset + 1 ] = (byte)dt.Month;
			b[ offset ] = (byte)dt.Day;
		}

		public static unsafe void SetTime( System.DateTime dt, byte[] b, int offset )
		{
			// Milliseconds are stored as hundredths of a second (0-99).
			b[ offset ] = (byte)( dt.Millisecond / 10 );
			b[ offset + 1 ] = (byte)dt.Second;
			b[ offset + 2 ] = (byte)dt.Minute;
			b[ offset + 3 ] = (byte)dt.Hour;
		}

	}
}
