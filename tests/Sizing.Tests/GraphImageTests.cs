/*
 * Tests that cmpGraphImage writes a GIF of the width and height given at construction, and that
 * plot numbers past its plot count throw DataException.
 */
using System.Drawing;
using System.IO;
using System.Text;
using sellaro.exception;
using sellaro.graph;
using Xunit;

namespace Sizing.Tests
{
	public class GraphImageTests
	{
		// A torque-speed graph as the results page draws it: two curves and their operating points.
		static cmpGraphImage TorqueSpeedGraph()
		{
			// Two plots on a 350 by 300 pixel image; plots are numbered from 1, so 1 and 2 are the
			// valid numbers here.
			cmpGraphImage g = new cmpGraphImage(2, 350, 300);
			Color c1 = Color.Red, c2 = Color.Blue;
			g.setPlotColor(1, ref c1);
			g.setPlotColor(2, ref c2);
			g.setXTitle("Speed");
			g.setYTitle("Torque");
			g.setXUnit("rpm");
			g.setYUnit("N-m");
			g.setGraphTitle("Torque Speed Curve");
			g.addPoint(1, 0, 2.0);
			g.addPoint(1, 3000, 1.8);
			g.addPoint(1, 5000, 1.2);
			g.addPoint(2, 0, 6.0);
			g.addPoint(2, 3000, 5.5);
			g.addPoint(2, 5000, 3.0);
			g.setSpecialPoint(1, 1500, 1.1);
			g.setSpecialPoint(2, 2500, 4.0);
			return g;
		}

		[Fact]
		public void GenerateGif_WritesAGifOfTheAskedSize()
		{
			MemoryStream ms = new MemoryStream();
			TorqueSpeedGraph().generateGif(ms);
			// MemoryStream.ToArray still returns the written bytes after the stream has been
			// closed.
			byte[] bytes = ms.ToArray(); // generateGif closes the stream
			string header = Encoding.ASCII.GetString(bytes, 0, 6);
			Assert.True(header == "GIF89a" || header == "GIF87a", header);
			// The bytes are decoded again through a fresh stream so the image's real dimensions
			// can be read.
			using (Image img = Image.FromStream(new MemoryStream(bytes)))
			{
				Assert.Equal(350, img.Width);
				Assert.Equal(300, img.Height);
			}
		}

		[Fact]
		public void PlotNumberBeyondThePlotCount_ThrowsDataException()
		{
			cmpGraphImage g = new cmpGraphImage(2, 100, 100);
			Assert.Throws<DataException>(() => g.addPoint(3, 1, 1));
			Color c = Color.Green;
			Assert.Throws<DataException>(() => g.setPlotColor(3, ref c));
		}
	}
}
