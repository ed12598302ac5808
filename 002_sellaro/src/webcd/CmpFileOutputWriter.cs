namespace sellaro.webcd
{
	using System;
	
	/// The CmpFileOutputWriter class implements CmpOutputWriter
	/// to write the sizing results to a HTML file.
	public class CmpFileOutputWriter : CmpOutputWriter
	{
		public System.String strHTMLName;
		private System.IO.FileStream fo;
		
		/// Constructor method. Initializes the instance variables.
		public CmpFileOutputWriter(System.String FileName)
		{
			strHTMLName = FileName;
		}
		
		/// Implemented to write the Sizing results to the output file.
		public virtual void  println(System.String x)
		{
			SupportClass.WriteOutput(fo, SupportClass.ToSByteArray(SupportClass.ToByteArray(x)));
			fo.WriteByte(0x0D);
			fo.WriteByte(0x0A);
		}
		
		public virtual void  print(System.String s1)
		{
		}
		
		public virtual void  print(int j, System.String s1)
		{
		}
		
		/// <summary>
		/// FileMode.Create overwrites an existing file.
		/// </summary>
		public virtual void  openFile()
		{
			fo = new System.IO.FileStream(strHTMLName, System.IO.FileMode.Create);
		}
		
		public virtual void  closeFile()
		{
			fo.Close();
		}
	}
}
