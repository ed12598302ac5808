/*
 * Has the same constructor set as ProductDBException, forwarding to SystemException; construction
 * from a cause alone gets the fixed message "Exception thrown".
 */
using System;

namespace sellaro.exception {

	[Serializable]
	public class SizingException : System.SystemException {
		public SizingException() {

		}

		public SizingException(String message)
			: base(message) {

		}

		public SizingException(String message, Exception cause)
			: base(message, cause) {
		}

		public SizingException(Exception cause)
			: base("Exception thrown", cause) {
		}
	}
}
