/*
 * Reads a whole text file, named at construction, into one string each time FileString is read,
 * using the system default encoding.
 */
namespace quavavia.velsavan
{
	using System;
	using System.IO;
	using System.Text;
	public class SMFileReader
	{
		public virtual string FileString
		{
			get
			{
				String strTextLine = System.Environment.NewLine;
				sb = new StringBuilder();
				StreamReader objStream = new StreamReader(strFileName, System.Text.Encoding.Default);
				StreamReader objSR = new StreamReader(objStream.BaseStream, objStream.CurrentEncoding);
				String strString = "";
				// Each line is appended with Environment.NewLine, so a non-empty file always ends
				// in a newline and mixed line endings come back uniform.
				while ((strString = objSR.ReadLine()) != null)
				{
					sb.Append(strString);
					sb.Append(strTextLine);
				}
				objStream.Close();
				return sb.ToString();
			}
		}
		private StringBuilder sb;
		private String strFileName;
		public SMFileReader(String str)
		{
			strFileName = str;
		}
	}
}
