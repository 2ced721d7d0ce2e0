/*
 * Entry point for the tool. It clears a log file in the temp folder, then takes a .PF path, a PDF
 * path and an optional output path. Fielder's constructor does all the work; any exception it
 * throws is logged, followed by "Complete."
 */
using System;
using System.IO;
using System.Linq;

namespace ConsoleTest
{
	class Program
	{
		public static FileInfo logPath;
		/// <summary>
		/// Swallows every write failure, including a null logPath if setup failed, so logging can
		/// never stop the run.
		/// </summary>
		public static void log(String log)
		{
			try
			{
			File.AppendAllText(logPath.FullName, log);
			}
			catch (Exception)
			{
			}
		}
		public static void Main(string[] args)
		{
			try
			{
				logPath = new FileInfo(System.IO.Path.GetTempPath() + "DownToPdferror.log");
				File.WriteAllText(logPath.FullName, "");
			}
			catch (Exception)
			{
			}
			log("Paramenters: count:" + args.Length + Environment.NewLine + args.Aggregate("paramenters at launch:", (current, arg) => current + "'" + arg + "' ")+ Environment.NewLine);
			try
			{
				switch (args.Length)
				{
					// With two arguments the PDF is rewritten in place.
					case 2:
						new Fielder(args[0], args[1]);
						break;
					case 3:
						new Fielder(args[0], args[1], args[2]);
						break;
					default:
						log("Usage: DownToPDF.exe input.PF input.pdf [output.pdf]" + Environment.NewLine);
						break;
				}
			}
			catch (Exception e)
			{
				log(e.Message + Environment.NewLine + e.StackTrace + Environment.NewLine);
			}
			finally
			{
				log("Complete." + Environment.NewLine);
			}
		}
	}
}
