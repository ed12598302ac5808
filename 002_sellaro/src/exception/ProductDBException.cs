/*
 * An exception type with the usual four constructors, all forwarding to SystemException; when only
 * a cause is given, the message is fixed to "Exception thrown".
 */
using System;

namespace sellaro.exception {

	[Serializable]
	public class ProductDBException : System.SystemException {
		public ProductDBException() {

		} 

		/*
		* @param message
		*/
		public ProductDBException(String message)
			: base(message) {

		}

		/*
		* @param message
		*/
		public ProductDBException(String message, Exception cause)
			: base(message, cause) {
		}

		/*
		* @param cause
		*/
		public ProductDBException(Exception cause)
			: base("Exception thrown", cause) {
		}
	}
}
