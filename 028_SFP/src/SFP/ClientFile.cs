/*
 * ClientFile tracks a local file to upload: its path, a cached byte size and KB size used for
 * space checks, an optional object name override, and whether it has been uploaded.
 */
using System.IO;
using ObroLin;


namespace SFP
{
	public class ClientFile
	{
		public ClientFile() { }

		public string filePath { get; set; }
		private long fileSize { get; set; }
		public long FileSize
		{
			get {
				// Zero means "not yet read", so the size is looked up on disk on first use. An
				// empty file is looked up again on every call.
				if (fileSize == 0)
				{
					FileInfo info = new FileInfo(filePath);
					fileSize = info.Length;
					return fileSize;
				}
				else
				{
					return fileSize;
				}
			}
			set
			{
				fileSize = value;
			}
		}

		public long FileSizeKB
		{
			get
			{
				// Integer division rounds down: 1500 bytes gives 1 KB.
				return FileSize / 1024;
			}
		}
		public string OverrideCopyKey { get; set; }

		public bool uploaded { get; set; }

		public bool fileExists()
		{
			return File.Exists(filePath);
		}
	}
}
