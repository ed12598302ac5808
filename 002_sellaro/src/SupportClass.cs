using System;
using System.Collections;
using System.Drawing;

/// <summary>
/// Helpers that the code converted from Java relies on: byte/char conversions, stream input and
/// output, a string tokenizer, a key set and per-Graphics drawing state.
/// </summary>
public class SupportClass
{
	/// <summary>Writes the bytes of an sbyte array to the stream.</summary>
	public static void WriteOutput(System.IO.Stream destination, sbyte[] source)
	{
		byte[] bytes = ToByteArray(source);
		destination.Write(bytes, 0, bytes.Length);
	}

	/// <summary>Reads up to count bytes into target from start; returns the number read, or -1 at the end.</summary>
	public static int ReadInput(System.IO.Stream source, sbyte[] target, int start, int count)
	{
		if (target.Length == 0)
			return 0;
		byte[] buffer = new byte[count];
		int total = 0, read;
		while (total < count && (read = source.Read(buffer, total, count - total)) > 0)
			total += read;
		if (total == 0)
			return -1;
		Buffer.BlockCopy(buffer, 0, target, start, total);
		return total;
	}

	public static sbyte[] ToSByteArray(byte[] source)
	{
		sbyte[] result = new sbyte[source.Length];
		Buffer.BlockCopy(source, 0, result, 0, source.Length);
		return result;
	}

	public static byte[] ToByteArray(sbyte[] source)
	{
		byte[] result = new byte[source.Length];
		Buffer.BlockCopy(source, 0, result, 0, source.Length);
		return result;
	}

	public static byte[] ToByteArray(string source)
	{
		return System.Text.Encoding.UTF8.GetBytes(source);
	}

	public static char[] ToCharArray(byte[] source)
	{
		return System.Text.Encoding.UTF8.GetChars(source);
	}

	/// <summary>Splits a string into the runs of characters between any of the delimiters.</summary>
	public class Tokenizer
	{
		private readonly string source;
		private readonly char[] delimiters;
		private int position;

		public Tokenizer(string source, string delimiters)
		{
			this.source = source;
			this.delimiters = delimiters.ToCharArray();
		}

		private void SkipDelimiters()
		{
			while (position < source.Length && Array.IndexOf(delimiters, source[position]) >= 0)
				position++;
		}

		public bool HasMoreTokens()
		{
			SkipDelimiters();
			return position < source.Length;
		}

		public string NextToken()
		{
			if (!HasMoreTokens())
				throw new InvalidOperationException("No more tokens.");
			int end = source.IndexOfAny(delimiters, position);
			if (end < 0)
				end = source.Length;
			string token = source.Substring(position, end - position);
			position = end;
			return token;
		}
	}

	/// <summary>The distinct elements of a collection; of a dictionary, its keys.</summary>
	public class HashSetSupport : ArrayList
	{
		public HashSetSupport(ICollection collection)
		{
			IDictionary dictionary = collection as IDictionary;
			foreach (object item in dictionary != null ? dictionary.Keys : collection)
				if (!Contains(item))
					Add(item);
		}
	}

	/// <summary>Keeps the current color and font of each Graphics, as a Java graphics context does.</summary>
	public class GraphicsManager
	{
		public static readonly GraphicsManager manager = new GraphicsManager();

		private class State
		{
			public Color color = Color.Black;
			public Font font = new Font(FontFamily.GenericSansSerif, 8);
		}

		private readonly Hashtable states = new Hashtable();

		private State GetState(Graphics g)
		{
			State state = (State) states[g];
			if (state == null)
			{
				state = new State();
				states[g] = state;
			}
			return state;
		}

		public void SetColor(Graphics g, Color color)
		{
			GetState(g).color = color;
		}

		public Color GetColor(Graphics g)
		{
			return GetState(g).color;
		}

		public void SetFont(Graphics g, Font font)
		{
			GetState(g).font = font;
		}

		public Font GetFont(Graphics g)
		{
			return GetState(g).font;
		}

		public Pen GetPen(Graphics g)
		{
			return new Pen(GetState(g).color);
		}

		public object GetBrush(Graphics g)
		{
			return new SolidBrush(GetState(g).color);
		}

		public Brush GetPaint(Graphics g)
		{
			return new SolidBrush(GetState(g).color);
		}
	}
}
