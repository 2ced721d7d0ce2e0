/*
 * FileEncryption encrypts and decrypts whole byte arrays with Rijndael, and its stream and file
 * helpers wrap those two methods. Each helper reads all input into memory first, then writes the
 * result to a file or stream.
 */
using System.IO;
using System.Text;
using System.Security.Cryptography;
using System;

namespace SFP
{
	public static class FileEncryption
	{
		/// <summary>
		/// The UTF-16 bytes of key are used as both the key and the IV, so an 8-character key gives
		/// 16 bytes for each. Decryption must use the same string.
		/// </summary>
		public static byte[] EncryptBytes(byte[] bInput, string key)
		{
			System.Text.UnicodeEncoding UE = new System.Text.UnicodeEncoding();
			byte[] k = UE.GetBytes(key);

			MemoryStream msOutput = new MemoryStream();
			RijndaelManaged cspObj = new RijndaelManaged();
			CryptoStream encStream = new CryptoStream(msOutput,
				cspObj.CreateEncryptor(k, k), CryptoStreamMode.Write);

			encStream.Write(bInput, 0, bInput.Length);
			// Closing the CryptoStream writes the final padded block; ToArray still works after
			// the MemoryStream is closed.
			encStream.Close();

			msOutput.Close();

			return msOutput.ToArray();
		}

		public static byte[] DecryptBytes(byte[] bInput, string key)
		{
			System.Text.UnicodeEncoding UE = new System.Text.UnicodeEncoding();
			byte[] k = UE.GetBytes(key);

			MemoryStream msInput = new MemoryStream(bInput);
			RijndaelManaged cspObj = new RijndaelManaged();
			CryptoStream decStream = new CryptoStream(msInput,
				cspObj.CreateDecryptor(k, k), CryptoStreamMode.Read);

			MemoryStream msOutput = new MemoryStream();

			int bin;
			// Reads the decrypted output one byte at a time until ReadByte returns -1 at the end
			// of the stream.
			while ((bin = decStream.ReadByte()) != -1)
				msOutput.WriteByte((byte)bin);
			msOutput.Close();
			decStream.Close();
			msInput.Close();

			return msOutput.ToArray();
		}

		public static void EncryptMemoryStream(MemoryStream msInput, string fileOutput, string key)
		{
			FileStream oFileStream = new FileStream(fileOutput, FileMode.Create);

			BinaryReader br = new BinaryReader(msInput);
			// ReadBytes returns fewer bytes than asked when the stream ends, so this reads
			// everything from the current position. A stream left at its end after writing gives
			// an empty input unless it is rewound first.
			Byte[] bInput = br.ReadBytes((int)msInput.Length + 1);
			msInput.Close();

			Byte[] bOutput = EncryptBytes(bInput, key);

			oFileStream.Write(bOutput, 0, bOutput.Length);
			oFileStream.Close();
		}

		/// <summary>
		/// Closes both streams when done, so callers must not use them afterwards.
		/// </summary>
		public static void EncryptFileStream(FileStream fsInput, FileStream fsOutput, string key)
		{
			BinaryReader br = new BinaryReader(fsInput);
			Byte[] bInput = br.ReadBytes((int)fsInput.Length + 1);
			fsInput.Close();

			Byte[] bOutput = EncryptBytes(bInput, key);

			fsOutput.Write(bOutput, 0, bOutput.Length);
			fsOutput.Close();
		}

		public static void DecryptFileStream(FileStream fsInput, FileStream fsOutput, string key)
		{
			BinaryReader br = new BinaryReader(fsInput);
			Byte[] bInput = br.ReadBytes((int)fsInput.Length + 1);
			fsInput.Close();

			Byte[] bOutput = DecryptBytes(bInput, key);

			fsOutput.Write(bOutput, 0, bOutput.Length);
			fsOutput.Close();
		}

		/// <summary>
		/// Appends the plaintext to msOutput at its current position and leaves it open, with its
		/// position at the end.
		/// </summary>
		public static void DecryptMemoryStream(FileStream fsInput, ref MemoryStream msOutput, string key)
		{
			BinaryReader br = new BinaryReader(fsInput);
			Byte[] bInput = br.ReadBytes((int)fsInput.Length + 1);
			fsInput.Close();
			Byte[] bOutput = DecryptBytes(bInput, key);

			msOutput.Write(bOutput, 0, bOutput.Length);
		}

		/// <summary>
		/// The input file must exist, and the output file is created or overwritten; both are
		/// closed by EncryptFileStream.
		/// </summary>
		public static void EncryptFile(string fileInput, string fileOutput, string key)
		{
			FileStream fsInput = new FileStream(fileInput, FileMode.Open);
			FileStream oFileStream = new FileStream(fileOutput, FileMode.Create);

			EncryptFileStream(fsInput, oFileStream, key);
		}

		public static void DecryptFile(string fileInput, string fileOutput, string key)
		{
			FileStream fsInput = new FileStream(fileInput, FileMode.Open);
			FileStream fsOutput = new FileStream(fileOutput, FileMode.Create);

			DecryptFileStream(fsInput, fsOutput, key);
		}
	}
}
