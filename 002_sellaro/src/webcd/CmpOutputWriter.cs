/*
 * Declares print and println for strings, plus a print overload that takes an int.
 */
using sellaro.sizing;
using sellaro.units;
using sellaro.exception;

namespace sellaro.webcd
{
	public interface CmpOutputWriter
	{
		void println(string s);
		void print(string s);
		void print(int i, string s);
	}
}
