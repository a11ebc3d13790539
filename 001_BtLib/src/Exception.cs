/*
 * Carries a library error code from Errors and an engine status number on top of System.Exception.
 * The object-initializer form used across the library calls the parameterless constructor, so its
 * Message is the framework default. Only the one-argument constructor puts the enum name into
 * Message.
 */
using System;

namespace BtLib
{
	/// <summary>
	/// Summary description for VBMException.
	/// </summary>
	public class Exception : System.Exception
	{
		public enum Errors
		{
			NoError = 0,
			BtrieveError = 126,
			InvalidDataTable = 125,
			InvalidParameter = 124,
			DataConversion = 123,
			InvalidMaxRecords = 122,
			NoFieldSpecified = 121,
			InvalidOperator = 120,
			VariableLenghtNotSupported = 119,
			DuplicateFieldName = 118,
			InvalidSearchCond = 117,
			DataTypeNotSupported = 116,
			StringConversion = 115,
			OpenDataFile = 114,
			ExpandFileName = 113,
            InvalidOperation = 112,
            InvalidRecordSize = 111,
			InvalidFieldName = 110,
			InvalidTableName = 109,
			InvalidKey = 108,
			OwnerNameTooLong = 107,
			DdfNotLoaded = 106,
			DdfAlreadyLoaded = 105,
			DdfInvalid = 104,
			DdfCloseError = 103,
			DdfReadError = 102,
			DdfOpenError = 101,
			OutOfMemroy = 100
		};

		private	Exception.Errors m_iErrorCode;
		private int m_iBtrieveStatus;

		public Exception.Errors ErrorCode { get { return m_iErrorCode; } set { m_iErrorCode = value; } }

		/// <summary>
		/// This is read-only, and neither constructor sets it, so it stays 0 unless it is assigned
		/// inside this class.
		/// </summary>
		public int BtrieveStatus { get { return m_iBtrieveStatus; } }

		public Exception()
		{
		}

		public Exception( Exception.Errors errorCode ) : base( errorCode.ToString() )
		{
			m_iErrorCode = errorCode;
		}

	}
}
