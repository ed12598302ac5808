using System;

namespace sellaro.exception
{
    /// <summary>
    /// Exception for collection problems. It derives from SystemException, and the Serializable
    /// attribute lets instances be serialized, although no serialization constructor is declared.
    /// </summary>
    [Serializable()]  
    public class CollectionException : System.SystemException
	{
		/// <summary>
		/// This exception was thrown when something happens with a collection. 
		/// </summary>
		public CollectionException()
		{
		}

		/// <summary>
		/// This exception was thrown when something happens with a collection.
		/// </summary>
		/// <param name="message"></param>
		public CollectionException(string message) : base(message)
		{
		}

		/// <summary>
		/// This exception was thrown when something happens with a collection.
		/// </summary>
		/// <param name="cause"></param>
		public CollectionException(System.Exception cause) : base ("Exception thrown", cause)
		{
		}

		/// <summary>
		/// This exception was thrown when something happens with a collection.
		/// </summary>
		/// <param name="message"></param>
		/// <param name="cause"></param>
		public CollectionException(string message, System.Exception cause) : base (message, cause)
		{
		}
	}
}
