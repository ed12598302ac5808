/*
 * Serializable SystemException subclass whose constructors hand message and cause straight to the
 * base.
 */
using System;

namespace sellaro.exception
{
	/// <summary>
	/// This is a generic exception class
	/// </summary>
	[Serializable()]
	public class DataException : SystemException
	{
		public DataException() : base()
		{
		}

		public DataException(System.String message) : base(message)
		{
		}
	
		public DataException(System.String message, System.Exception cause)	: base(message, cause)
		{
		}
	
		/// <summary>
		/// A cause alone still yields a fixed message text.
		/// </summary>
		public DataException(System.Exception cause) : base("Exception thrown", cause)
		{
		}
	}
}
