/*
 * Declares native entry points and pointer-level helpers for a client of the WBTRV32 record
 * library: P/Invoke bindings reach BTRCALL, the C runtime, kernel32 and oleaut32, and static
 * methods build on them. The helpers convert between managed, ANSI and wide strings, shape
 * fixed-width text fields in place, rebias 8-byte doubles between the IEEE layout and a second
 * layout with the exponent in the top byte, and read arrays of field and index descriptors through
 * fixed byte offsets. All of them work on caller-owned unmanaged buffers, and most cannot check
 * those buffers' sizes. Only StringToAnsi and AnsiToBstr allocate. The Set methods write static
 * state shared by the whole class.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security;

internal partial class Module
{
	/// <summary>
	/// The three BTRCALL overloads bind the same export and differ only in how the position block,
	/// key length and key number are typed. The compiler picks one from the argument types, so a
	/// caller passing short key values reaches the short-typed overload.
	/// </summary>
	[DllImport("WBTRV32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int BTRCALL(short operation, void* positionBlock, void* dataBuffer, ushort* dataLength, void* keyBuffer, byte keyLength, sbyte keyNumber);

	/// <summary>
	/// Takes the same arguments as BTRCALL plus a client identifier pointer, which is handed to the
	/// native library unchanged.
	/// </summary>
	[DllImport("WBTRV32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int BTRCALLID(short operation, void* positionBlock, void* dataBuffer, ushort* dataLength, void* keyBuffer, byte keyLength, sbyte keyNumber, void* clientId);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void free(void* memblock);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* strcpy(sbyte* result, sbyte* src);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* calloc(uint typeSize, uint numOfTypes);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* memset(void* dest, int c, uint count);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int WideCharToMultiByte(uint CodePage, uint dwFlags, ushort* lpWideCharStr, int cchWideChar, sbyte* lpMultiByteStr, int cchMultiByte, sbyte* lpDefaultChar, int* lpUsedDefaultChar);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int MultiByteToWideChar(uint CodePage, uint dwFlags, sbyte* lpMultiByteStr, int cchMultiByte, ushort* lpWideCharStr, int cchWideChar);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* memcpy(void* dest, void* src, uint count);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int strcmp(sbyte* string1, sbyte* string2);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern uint strlen(sbyte* str);

	[DllImport("oleaut32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern ushort* SysAllocStringLen(ushort* strIn, uint ui);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* lstrcatA(sbyte* str1, sbyte* str2);

	/// <summary>
	/// Code page 0 is the system ANSI code page. The length of -1 makes the converter read up to
	/// and including the terminator. The converter is told the destination holds 2048 bytes, so
	/// achA must be at least that large or the converted text must fit. The return value is
	/// ignored, so a failed conversion is not reported.
	/// </summary>
	public static unsafe void WideToAnsi(ushort* szW, sbyte* achA)
	{
		WideCharToMultiByte(0u, 0u, szW, -1, achA, 2048, null, null);
	}

	/// <summary>
	/// Same contract as WideToAnsi in the other direction: szW is assumed to hold 2048 wide
	/// characters, and the terminator is converted along with the text.
	/// </summary>
	public static unsafe void AnsiToWide(sbyte* ach, ushort* szW)
	{
		MultiByteToWideChar(0u, 0u, ach, -1, szW, 2048);
	}

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* memmove(void* dest, void* src, uint count);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* strchr(sbyte* str, int c);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern double atof(sbyte* str);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int atoi(sbyte* str);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int atol(sbyte* str);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* lstrcpyA(sbyte* lpString1, sbyte* lpString2);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int lstrlenA(sbyte* lpString);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern ushort* wcscpy(ushort* dest, ushort* src);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern long _atoi64(sbyte* str);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* strcat(sbyte* result, sbyte* src);

	/// <summary>
	/// Returns a BSTR of strlen characters that the caller must free. The converter gets x + 1 as
	/// the buffer size, so the terminator is counted within the limit. The BSTR allocation itself
	/// already holds a terminator slot.
	/// </summary>
	public static unsafe ushort* AnsiToBstr(sbyte* lpStr)
	{
		// strlen counts bytes, and each wide character comes from at least one source byte, so x
		// characters are enough for the converted text.
		int x = (int)strlen(lpStr);
		ushort* ptr = SysAllocStringLen(null, (uint)x);
		MultiByteToWideChar(0u, 0u, lpStr, -1, ptr, x + 1);
		return ptr;
	}

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int isdigit(int n);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* strncat(sbyte* dest, sbyte* src, uint count);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* _ecvt(double _Value, int _DigitCount, int* _PtDec, int* _PtSign);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* strdup(sbyte* src);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int isalpha(int c);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* _i64toa(long num, sbyte* str, int radix);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern uint strspn(sbyte* str1, sbyte* str2);

	[DllImport("WBTRV32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int BTRCALL(short operation, void* positionBlock, void* dataBuffer, ushort* dataLength, void* keyBuffer, short keyLength, short keyNumber);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern sbyte* strncpy(sbyte* dest, sbyte* src, uint count);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int memcmp(void* buf1, void* buf2, uint count);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern uint GetShortPathNameA(sbyte* lpszLongPath, sbyte* lpszShortPath, uint cchBuffer);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int _access(sbyte* path, int mode);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* malloc(uint size);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void FatalAppExitA(uint uAction, sbyte* lpMessageText);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern uint GetPrivateProfileStringA(sbyte* lpAppName, sbyte* lpKeyName, sbyte* lpDefault, sbyte* lpReturnedString, uint nSize, sbyte* lpFileName);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int _unlink(sbyte* path);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int stricmp(sbyte* string1, sbyte* string2);

	[DllImport("WBTRV32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int BTRCALL(short operation, sbyte* positionBlock, void* dataBuffer, ushort* dataLength, void* keyBuffer, byte keyLength, sbyte keyNumber);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* realloc(void* memblock, uint size);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public static extern int _ismbblead(uint _C);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, EntryPoint = "??2@YAPAXI@Z", PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void* @new(uint size);

	[DllImport("msvcrt.dll", CallingConvention = CallingConvention.Cdecl, EntryPoint = "??3@YAXPAX@Z", PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern void delete(void* p);

	[DllImport("kernel32.dll", CallingConvention = CallingConvention.Winapi, PreserveSig = true)]
	[SuppressUnmanagedCodeSecurity]
	public unsafe static extern int HeapFree(void* hHeap, uint dwFlags, void* lpMem);

	/// <summary>
	/// Copies a managed string into a caller buffer of bufSize bytes as ANSI text, going through a
	/// temporary HGlobal copy.
	/// </summary>
	public unsafe static void StringToAnsi(string s, sbyte* result, int bufSize)
	{
		*result = 0;
		// Because the terminator is written first, both a null string and the throw path below
		// leave result as an empty string.
		if (s == null)
		{
			return;
		}
		IntPtr intPtr2 = Marshal.StringToHGlobalAnsi(s);
		if (intPtr2 != IntPtr.Zero)
		{
			try
			{
				sbyte* ptr = (sbyte*)intPtr2;
				// The strict comparison keeps one byte for the terminator: with bufSize 10, at
				// most 9 characters are copied.
				if (strlen(ptr) < (uint)bufSize)
				{
					strcpy(result, ptr);
				}
				else
				{
					throw new BtLib.Exception(BtLib.Exception.Errors.StringConversion);
				}
			}
			finally
			{
				// Runs on both the copy and the throw path, so the temporary ANSI copy is always
				// released.
				Marshal.FreeHGlobal(intPtr2);
			}
		}
	}

	/// <summary>
	/// Keeps only ASCII digits, '.' (46) and '-' (45) and then terminates the output. For example,
	/// "-1,234.5 kg" becomes "-1234.5". The write pointer never passes the read pointer, so pszDst
	/// may be the same buffer as pszSrc.
	/// </summary>
	public unsafe static void ExtractNumeric(sbyte* pszSrc, sbyte* pszDst)
	{
		for (; *pszSrc != 0; pszSrc++)
		{
			if (isdigit((int)(*pszSrc)) != 0 || *pszSrc == 46 || *pszSrc == 45)
			{
				*(pszDst++) = *pszSrc;
			}
		}
		*pszDst = 0;
	}

	/// <summary>
	/// Returns 1 when every character equals cFilled and 0 at the first mismatch. An empty string
	/// returns 1.
	/// </summary>
	public unsafe static int IsFilledWith(sbyte* lpStr, sbyte cFilled)
	{
		while (*lpStr != 0)
		{
			if (*(lpStr++) != cFilled)
			{
				return 0;
			}
		}
		return 1;
	}

	/// <summary>
	/// Turns the last iDec characters into a fraction in place. For "12345" with iDec 2: num is 5,
	/// num2 is 3, "45" shifts right one byte, '.' lands at index 3, and the terminator at index 6
	/// gives "123.45". The buffer needs one spare byte, and iDec must not exceed the length.
	/// </summary>
	public unsafe static void InsertDecimalPoint(sbyte* lpsz, int iDec)
	{
		int num = (int)strlen(lpsz);
		int num2 = num - iDec;
		// memmove is used because the source and destination ranges overlap by all but one byte.
		memmove(lpsz + num2 + 1, lpsz + num2, (uint)iDec);
		*(lpsz + num2) = 46;
		*(lpsz + (num + 1)) = 0;
	}

	/// <summary>
	/// Appends spaces until the text is iLength bytes long and does nothing if it is already that
	/// long. The old terminator is overwritten and no new one is written, so the result is an
	/// iLength-byte fixed field.
	/// </summary>
	public unsafe static void PadWithSpaces(sbyte* lpStr, int iLength)
	{
		int num = lstrlenA(lpStr);
		sbyte* ptr = lpStr + num;
		while (num < iLength)
		{
			*(ptr++) = 32;
			num++;
		}
	}

	/// <summary>
	/// Walks back from byte iLength - 1 and turns each trailing space into a zero byte, stopping at
	/// the first non-space or at the start. "AB  " with iLength 4 becomes "AB" followed by two
	/// zeros. No terminator is needed, because iLength bounds the scan.
	/// </summary>
	public unsafe static void TrimTrailingSpaces(sbyte* lpStr, int iLength)
	{
		sbyte* ptr = lpStr + iLength - 1;
		while (iLength > 0)
		{
			if (*ptr == 32)
			{
				*ptr = 0;
				ptr--;
				iLength--;
				continue;
			}
			break;
		}
	}

	/// <summary>
	/// The four text types get one extra byte for a terminator, so a 10-byte string field needs 11.
	/// Date and time always take 4, bit takes 1, and currency, timestamp and blob take 8 whatever
	/// iSize says. Every other type keeps iSize.
	/// </summary>
	public static int GetFieldBufferSize(BtLib.BtrieveTypes tt, int iSize)
	{
		switch (tt)
		{
		case BtLib.BtrieveTypes.@string:
		case BtLib.BtrieveTypes.@decimal:
		case BtLib.BtrieveTypes.lstring:
		case BtLib.BtrieveTypes.zstring:
			return iSize + 1;
		case BtLib.BtrieveTypes.date:
		case BtLib.BtrieveTypes.time:
			return 4;
		case BtLib.BtrieveTypes.bit:
			return 1;
		case BtLib.BtrieveTypes.currency:
		case BtLib.BtrieveTypes.timestamp:
		case BtLib.BtrieveTypes.blob:
			return 8;
		default:
			return iSize;
		}
	}

	/// <summary>
	/// Reverses 8 bytes in place with XOR swaps. The loop runs for i = 0 to 3 and swaps pairs
	/// (0,7), (1,6), (2,5) and (3,4). The two indices are never equal, so the XOR swap cannot zero
	/// a byte. Returns the same pointer.
	/// </summary>
	public unsafe static byte* inverse_8byte(byte* src)
	{
		for (int i = 0; i < 7 - i; i++)
		{
			*(src + i) ^= *(src + (7 - i));
			*(src + (7 - i)) ^= *(src + i);
			*(src + i) ^= *(src + (7 - i));
		}
		return src;
	}

	/// <summary>
	/// Copies the double into msbin and rewrites it there: the 11-bit exponent is rebased from bias
	/// 1023 to bias 129 into one byte, the sign moves next to the mantissa, and the mantissa shifts
	/// left 3 bits. For 1.0 (3FF0000000000000), the exponent 1023 becomes 129, giving a top byte of
	/// 0x81 and zeros elsewhere. Returns 0 on success.
	/// </summary>
	public unsafe static int IeeeToMsbin(double* ieee, double* msbin)
	{
		int num = 8;
		byte* ptr = (byte*)ieee;
		byte* ptr2 = (byte*)msbin;
		int i;
		for (i = 0; i < num; i++)
		{
			*(ptr2 + i) = *(ptr + i);
		}
		// On the little-endian host the reversal puts the most significant byte at index 0, so the
		// indexing below runs from sign and exponent down to the low mantissa.
		inverse_8byte(ptr2);
		int sign = *ptr2 & 0x80;
		// The low 7 bits of byte 0 and the high nibble of byte 1 form the exponent: for 1.0, 0x3F
		// << 4 plus 0xF gives 1023.
		int num2 = ((*ptr2 & 0x7F) << 4) + (*(ptr2 + 1) >> 4);
		num2 -= 1023;
		num2 += 129;
		// A value whose rebased exponent does not fit in a byte returns -1, and msbin then holds
		// only the reversed copy. This includes 0.0: its exponent field 0 gives -894.
		if (num2 > 255 || num2 < 0)
		{
			return -1;
		}
		// Each byte takes its own low 5 bits shifted up 3, plus the top 3 bits of the next byte.
		// The sbyte cast discards bits shifted past 8. In byte 1 this drops three of the
		// exponent's low bits and leaves the fourth in bit 7.
		for (i = 1; i < 7; i++)
		{
			uint num3;
			*(sbyte*)(ptr2 + i) = (sbyte)(*(ptr2 + i) << 3);
			num3 = *(ptr2 + (i + 1));
			num3 >>= 5;
			*(sbyte*)(ptr2 + i) = (sbyte)(*(ptr2 + i) + (int)num3);
		}
		*(sbyte*)(ptr2 + i) = (sbyte)(*(ptr2 + i) << 3);
		// Bit 7 of byte 1, which still holds a leftover exponent bit, is overwritten with the
		// sign.
		if (sign != 0)
		{
			*(ptr2 + 1) |= 128;
		}
		else
		{
			*(ptr2 + 1) &= 127;
		}
		*(sbyte*)ptr2 = (sbyte)num2;
		inverse_8byte(ptr2);
		return 0;
	}

	/// <summary>
	/// Reverses IeeeToMsbin: the exponent byte is rebased from bias 129 to 1023, the mantissa
	/// shifts right 3 bits, and the sign returns to the top bit. For 0x81 followed by zeros, the
	/// exponent becomes 1023 and the result is 3FF0000000000000, which is 1.0. The three lowest
	/// mantissa bits are shifted out, and this path always returns 0.
	/// </summary>
	public unsafe static int MsbinToIeee(double* msbin, double* ieee)
	{
		int num = 8;
		byte* ptr = (byte*)msbin;
		byte* ptr2 = (byte*)ieee;
		int i;
		for (i = 0; i < num; i++)
		{
			*(ptr2 + i) = *(ptr + i);
		}
		inverse_8byte(ptr2);
		int sign = *(ptr2 + 1) & 0x80;
		int num2 = *ptr2;
		num2 -= 129;
		num2 += 1023;
		uint carry = 0u;
		// Each byte shifts right 3 and receives the previous byte's low 3 bits in its top bits.
		// The carry is not masked, but the sbyte cast keeps only its low 8 bits.
		for (i = 1; i < 8; i++)
		{
			uint num3 = *(ptr2 + i);
			*(sbyte*)(ptr2 + i) = (sbyte)(*(ptr2 + i) >> 3);
			*(sbyte*)(ptr2 + i) = (sbyte)(*(ptr2 + i) + (int)carry);
			carry = num3 << 5;
		}
		*(sbyte*)(ptr2 + 1) = (sbyte)(*(ptr2 + 1) & 0xF);
		*(sbyte*)(ptr2 + 1) = (sbyte)(*(ptr2 + 1) + ((num2 & 0xF) << 4));
		*(sbyte*)ptr2 = (sbyte)(num2 >> 4);
		// The preceding steps keep the top mantissa nibble of byte 1 (the &0xF also clears the
		// sign that shifted into bit 4), put the exponent's low nibble above it and its high bits
		// in byte 0. The exponent is at most 255 - 129 + 1023 = 1149, so byte 0 holds at most 71
		// and bit 7 is free for the sign.
		if (sign != 0)
		{
			*ptr2 |= 128;
		}
		inverse_8byte(ptr2);
		return 0;
	}

	/// <summary>
	/// Walks iNumOfFields field descriptors and returns the short at byte 8 of the first one whose
	/// short at byte 14 equals the int at byte 32 of the index descriptor. The other lookups below
	/// use the same walk and differ only in what they return.
	/// </summary>
	public unsafe static int GetKeyFieldOffset(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				return *((short*)pFieldInfo + 4);
			}
			// Descriptors are read as records 18 bytes apart.
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		// A missing match returns 0, which cannot be told apart from a real offset of 0.
		return 0;
	}

	/// <summary>
	/// Same match as GetKeyFieldOffset, but returns the short at byte 4 of the matched descriptor;
	/// 0 when no field matches.
	/// </summary>
	public unsafe static int GetKeyFieldSize(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				return *((short*)pFieldInfo + 3);
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// For the matched field, starts at 256 and adds 1 if index int 1 is -1, 2 if int 2 is -1, 8 if
	/// int 4 is nonzero, 16 if int 5 is nonzero, and 64 if int 3 is not -1. With ints 1 to 5 equal
	/// to -1, -1, -1, 0, 0, the result is 259. Returns 0 when no field matches.
	/// </summary>
	public unsafe static int GetKeyFlags(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				int num = 256;
				if (*((int*)pIndexInfo + 1) == -1)
				{
					num++;
				}
				if (*((int*)pIndexInfo + 2) == -1)
				{
					num += 2;
				}
				if (*((int*)pIndexInfo + 4) != 0)
				{
					num += 8;
				}
				if (*((int*)pIndexInfo + 5) != 0)
				{
					num += 16;
				}
				if (*((int*)pIndexInfo + 3) != -1)
				{
					num += 64;
				}
				return num;
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Same match, but returns the short at byte 2 of the matched descriptor; 0 when no field
	/// matches.
	/// </summary>
	public unsafe static int GetKeyFieldType(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				return *((short*)pFieldInfo + 2);
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Returns 1 as soon as any descriptor's short at byte 2 is 12 or 13, and 0 otherwise,
	/// including when the count is 0.
	/// </summary>
	public unsafe static int HasVariableField(BtLib._FIELD_INFO* pFieldInfo, int iNumOfField)
	{
		for (int i = 0; i < iNumOfField; i++)
		{
			if (*((short*)pFieldInfo + 2) == 12 || *((short*)pFieldInfo + 2) == 13)
			{
				return 1;
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Behaves exactly like PadWithSpaces, overwriting the terminator without writing a new one.
	/// </summary>
	public unsafe static void PadBuffer(sbyte* lpBuf, int iBufSize)
	{
		int num = lstrlenA(lpBuf);
		while (num < iBufSize)
		{
			*(lpBuf + num) = 32;
			num++;
		}
	}

	/// <summary>
	/// These setters write static fields, so each value holds for every later call in the process
	/// until it is set again.
	/// </summary>
	public static void SetDateType(int n)
	{
		dateType = n;
	}

	public static void SetSignNibble(int n)
	{
		signNibble = n;
	}

	public static void SetFloatSize(short s)
	{
		floatSize = s;
	}

	public static void SetFillSpace([MarshalAs(UnmanagedType.U1)] bool b)
	{
		fillSpace = b;
	}

	/// <summary>
	/// Identical to GetKeyFieldOffset; a change to the lookup must be made in both.
	/// </summary>
	public unsafe static int GetIndexFieldOffset(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				return *((short*)pFieldInfo + 4);
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Identical to GetKeyFieldSize.
	/// </summary>
	public unsafe static int GetIndexFieldSize(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				return *((short*)pFieldInfo + 3);
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Sums the byte-4 sizes of descriptors whose byte-2 value is neither 12 nor 13. With sizes 4,
	/// 10 and 8 where only the 10 has type 12, the result is 12.
	/// </summary>
	public unsafe static int GetFixedRecordLength(BtLib._FIELD_INFO* pFieldInfo, int iNumOfFields)
	{
		int num = 0;
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 2) != 12 && *((short*)pFieldInfo + 2) != 13)
			{
				num += *((short*)pFieldInfo + 3);
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return num;
	}

	/// <summary>
	/// Identical to GetKeyFlags, including the 256 base and the added bits.
	/// </summary>
	public unsafe static int GetIndexKeyFlags(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				int num = 256;
				if (*((int*)pIndexInfo + 1) == -1)
				{
					num++;
				}
				if (*((int*)pIndexInfo + 2) == -1)
				{
					num += 2;
				}
				if (*((int*)pIndexInfo + 4) != 0)
				{
					num += 8;
				}
				if (*((int*)pIndexInfo + 5) != 0)
				{
					num += 16;
				}
				if (*((int*)pIndexInfo + 3) != -1)
				{
					num += 64;
				}
				return num;
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Identical to GetKeyFieldType.
	/// </summary>
	public unsafe static int GetIndexFieldType(BtLib._FIELD_INFO* pFieldInfo, BtLib._INDEX_INFO* pIndexInfo, int iNumOfFields)
	{
		for (int i = 0; i < iNumOfFields; i++)
		{
			if (*((short*)pFieldInfo + 7) == *((int*)pIndexInfo + 8))
			{
				return *((short*)pFieldInfo + 2);
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Identical to HasVariableField.
	/// </summary>
	public unsafe static int ContainsVariableField(BtLib._FIELD_INFO* pFieldInfo, int iNumOfField)
	{
		for (int i = 0; i < iNumOfField; i++)
		{
			if (*((short*)pFieldInfo + 2) == 12 || *((short*)pFieldInfo + 2) == 13)
			{
				return 1;
			}
			pFieldInfo = (BtLib._FIELD_INFO*)((byte*)pFieldInfo + 18);
		}
		return 0;
	}

	/// <summary>
	/// Zeroes the first two ints of the list header in place and returns the same pointer, so the
	/// call can be used inside an expression.
	/// </summary>
	[SpecialName]
	public unsafe static BtLib.llist* InitList(BtLib.llist* b)
	{
		*(int*)b = 0;
		*((int*)b + 1) = 0;
		return b;
	}
}
