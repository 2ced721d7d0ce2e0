/*
 * Reads a sample print file through BelritecPrintFile, writes each form's name and field count to
 * the console, and expects 31 forms once repeated names are made unique.
 */
using System;
using NUnit.Framework;

using main.belritec.prt.printfilecomparer;

namespace BelritecPrintFileClass
{
	[TestFixture]
	public class TestPrintFileClass
	{
		[Test]
		public void TestReadPrintFile()
		{
			var printFile = new BelritecPrintFile(@".\Data\00ECB570.PI5","2015");

			foreach (var form in printFile.Forms)
			{
				Console.WriteLine(form.Value.FormName);
				Console.WriteLine(form.Value.Fields.Count);
			}

			Assert.AreEqual(31,printFile.Forms.Count,"Form Count" );
		}
	}

}
