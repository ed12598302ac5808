using System;
namespace sellaro.webcd
{
	
	/// <summary>
	/// A WebCD web page is intended to generate generic CAD output based a set of input values. This class is implemented by each SmartSizer component and serves
	/// to arrange the generic CAD output data in the format specific to that component.
	/// </summary>
	public abstract class WebCDPage
	{
		virtual public CmpOutputWriter OutputWriter
		{
			// Write-only property; the field itself is public for reading.
			set
			{
				out_Renamed = value;
			}
			
		}
		/// <summary>
		/// CmpOutputWriter object that accepts the html text to be added.
		/// </summary>
		public CmpOutputWriter out_Renamed;
		
		/// <summary>
		/// A method responsible for initializing variables to be used.
		/// </summary>
		public abstract void  initializePage();
		
		/// <summary>
		/// Parse through the data & process it for WebCD format.
		/// </summary>
		/// <param name="s">data to be parsed</param>
		public abstract void  setPageData(System.String s);
		
		/// <summary>
		/// Parse through the data & process it for WebCD format
		/// </summary>
		/// <param name="s">data to be parsed</param>
		public abstract void  setPageParam(System.String s);
		
		/// <summary>
		/// generate html out to be displayed
		/// </summary>
		public abstract void  generateHTML();
		
		/// <summary>
		/// Uninitialize all variables.
		/// </summary>
		public abstract void  uninitializePage();
	}
}
