using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Runtime.ExceptionServices;
using System.Text;

namespace twofishnetwrapper
{
	/// <summary>
	/// This class acts as a wrapper for the LanreLinLib.dll twofish encryption 
	/// library.  twofish is a symmetric block cipher with a 128-bit block size and 
	/// key sizes up to 256 bits.
	/// </summary>
	public class TwoFish
	{
		#region Externals
		private const string DLLPATH = "LanreLinLib.dll";
		/// <summary>
		/// Built-in key used by the buffer methods and the print and DPF file methods; it is
		/// checked by CheckKey like a caller-supplied key.
		/// </summary>
		private const string sKey = "YOUR_16_BYTE_KEY";

		/// <summary>
		/// Initializes twofish Library for encryption and decryption.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
		static extern void init();

		/// <summary>
		/// Frees twofish library and deallocates any memory that was allocated.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
		static extern void destroy();

		/// <summary>
		/// Encrypts a file to a file using the provided key.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="keyBytes">String that defines the encryption key.</param>
		/// <param name="srcFile">String that defines the file to be encrypted.  Format of the string is based on Marshal.StringToHGlobalAnsi() and Marshal.PtrToStringAnsi()</param>
		/// <param name="dstFile">String that defines the file output location.  Format of the string is based on Marshal.StringToHGlobalAnsi() and Marshal.PtrToStringAnsi()</param>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
        static extern void encryptFile(
            String keyBytes,
            String srcFile, 
            string dstFile);

		/// <summary>
		/// Decrypts a file to a file using the provided key.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="keyBytes">String that defines the encryption key.</param>
		/// <param name="srcFile">String that defines the file to be decrypted.  Format of the string is based on Marshal.StringToHGlobalAnsi() and Marshal.PtrToStringAnsi()</param>
		/// <param name="dstFile">String that defines the file output location.  Format of the string is based on Marshal.StringToHGlobalAnsi() and Marshal.PtrToStringAnsi()</param>
        [DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
        static extern void decryptFile(
            string keyBytes, 
            string srcFile, 
            string dstFile);

		/// <summary>
		/// Encrypts a file to a buffer using the provided key.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="keyBytes">String that defines the encryption key.</param>
		/// <param name="srcFile">String that defines the file to be encrypted.  Format of the string is based on Marshal.StringToHGlobalAnsi() and Marshal.PtrToStringAnsi()</param>
		/// <param name="fileSize">Ptr to int that returns the size of the buffer</param>
		/// <returns>Ptr to IntPtr that references the encrypted memory.</returns>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
		static unsafe extern IntPtr encryptToBuffer(
            string keyBytes, 
            string srcFile, 
            int* fileSize);

		/// <summary>
		/// Decrypts a file to a buffer using the provided key.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="keyBytes">String that defines the encryption key.</param>
		/// <param name="srcFile">String that defines the file to be decrypted.  Format of the string is based on Marshal.StringToHGlobalAnsi() and Marshal.PtrToStringAnsi()</param>
		/// <param name="fileSize">Ptr to int that returns the size of the buffer</param>
		/// <returns>Ptr to IntPtr that references the decrypted memory.</returns>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
        static unsafe extern IntPtr decryptToBuffer(
            string keyBytes, 
            string srcFile, 
            int* fileSize);

		/// <summary>
		/// Decrypts a buffer to a buffer using the provided key.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="keyBytes">String that defines the encryption key.</param>
		/// <param name="srcBuffer">Buffer to be decrypted</param>
		/// <param name="bufferSize">Ptr to int that returns the size of the buffer</param>
		/// <returns>Ptr to IntPtr that references the decrypted memory.</returns>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
        static unsafe extern IntPtr decryptBufferToBuffer(
            string keyBytes, 
            char* srcBuffer, int* bufferSize);

		/// <summary>
		/// Encrypts a buffer to a buffer using the provided key.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="keyBytes">String that defines the encryption key.</param>
		/// <param name="srcBuffer">Buffer to be encrypted.</param>
		/// <param name="bufferSize">Ptr to int that returns the size of the buffer</param>
		/// <returns>Ptr to IntPtr that references the encrypted memory.</returns>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
        static unsafe extern IntPtr encryptBufferToBuffer(
            string keyBytes, 
            char* srcBuffer, int* bufferSize);

		/// <summary>
		/// Frees a buffer that was allocated in one of the above functions.
		/// MAC OS X Note: requires CallingConvention.Cdecl
		/// </summary>
		/// <param name="buffer">Buffer to be freed.</param>
		[DllImport(DLLPATH, CallingConvention = CallingConvention.Cdecl)]
        static unsafe extern void freeBuffer(IntPtr buffer);
		#endregion Externals

		private static bool _initialized = false;

		/// <summary>
		/// Constructor that calls InitializeTwoFishLibrary() to open the Twofish 
		/// library before use.
		/// </summary>
		public TwoFish()
		{
			// Every construction goes through the static guard, so making many instances does not
			// call init again.
			InitializeTwoFishLibrary();
		}

		/// <summary>
		/// Opens the twofish library and allocates needed memory for encryption and 
		/// decryption.
		/// </summary>
		public static void InitializeTwoFishLibrary()
		{
			// The flag is static and shared by every instance; init runs once per process until
			// DestroyTwoFishLibrary resets it. There is no locking, so concurrent first calls can
			// both run init.
			if (!_initialized)
			{
				_initialized = true;
				init();
			}
		}

		/// <summary>
		/// Closes the twofish library and deallocates memory.
		/// </summary>
		public static void DestroyTwoFishLibrary()
		{
			if (_initialized)
			{
				// After destroy, any existing instance still calls the native functions; a new
				// TwoFish or InitializeTwoFishLibrary call is needed first.
				_initialized = false;
				destroy();
			}
		}

		/// <summary>
		/// Encrypts the file and returns the buffer.
		/// </summary>
		/// <param name="source">A full pathname of a file to be encrypted.</param>
		/// <returns>A buffer of encrypted data or empty if no data.</returns>
		[HandleProcessCorruptedStateExceptions]
		public byte[] EncryptToBuffer(string source)
		{
			// Starts as IntPtr.Zero so the finally block has a defined value even if the native
			// call never runs.
			IntPtr dstPtr = new IntPtr();
			byte[] returnValue = new byte[0];

			try
			{
				unsafe
				{
					CheckKey(sKey);

					// The cast to int assumes files under 2 GB; larger lengths wrap and can turn
					// negative or zero.
					int size = (int)(new System.IO.FileInfo(source).Length);
					// Empty files never reach the native library, so an empty array is returned
					// and nothing needs freeing.
					if (size != 0)
					{
						// size goes in as the file length and comes back as the length of the
						// native buffer, which can differ from the input (for example a 10-byte
						// file may come back padded to a whole 16-byte block).
						dstPtr = encryptToBuffer(sKey, source, &size);

						if (dstPtr != default(IntPtr))
						{
							returnValue = new byte[size];
							Marshal.Copy(dstPtr, returnValue, 0, size);
						}

						return returnValue;
					}
					else
					{
						return new byte[0];
					}
				}
			}
			catch (Exception ex)
			{
				// Only the message is kept; the original exception and its stack trace are not
				// passed on as an inner exception.
				throw new ZaldetecTwoFishWrapperException(string.Format("EncryptToBuffer: {0}", ex.Message));
			}
			finally
			{
				// The native buffer is freed only when copied data came back; a non-null pointer
				// with a returned size of 0 leaves returnValue empty and skips the free.
				if (returnValue.Length != 0)
				{
					unsafe { freeBuffer(dstPtr); }
				}
			}
		}

		/// <summary>
		/// Decrypts the file and returns the buffer.
		/// </summary>
		/// <param name="source">A full pathname of a file to be decrypted.</param>
		/// <returns>A buffer of decrypted data or empty if no data.</returns>
		[HandleProcessCorruptedStateExceptions]
		public byte[] DecryptToBuffer(string source)
		{
			IntPtr dstPtr = new IntPtr();
			byte[] returnValue = new byte[0];

			try
			{
				unsafe
				{
					CheckKey(sKey);

					int size = (int)(new System.IO.FileInfo(source).Length);
					if (size != 0)
					{
						// size is both input (file length) and output (decrypted length), so it
						// must be read only after this call returns.
						dstPtr = decryptToBuffer(sKey, source, &size);

						if (dstPtr != default(IntPtr))
						{
							returnValue = new byte[size];
							Marshal.Copy(dstPtr, returnValue, 0, size);
						}
                        
						return returnValue;
					}
					else
					{
						return new byte[0];
					}
				}
			}
			catch (Exception ex)
			{
				throw new ZaldetecTwoFishWrapperException(string.Format("DecryptToBuffer: {0}", ex.Message));
			}
			finally
			{
                if (returnValue.Length != 0)
                {
                    unsafe { freeBuffer(dstPtr); }
                }
			}
		}

		/// <summary>
		/// Decrypts the file and returns it as a string.
		/// </summary>
		/// <param name="source">A full pathname of a file to be decrypted.</param>
		/// <returns>string of decrypted data or empty if no data.</returns>
		[HandleProcessCorruptedStateExceptions]
		public string DecryptToString(string source)
		{
			IntPtr dstPtr = new IntPtr();
			byte[] returnValue = new byte[0];

			try
			{
				unsafe
				{
					CheckKey(sKey);

					int size = (int)(new System.IO.FileInfo(source).Length);
					if (size != 0)
					{
						dstPtr = decryptToBuffer(sKey, source, &size);

						if (dstPtr != default(IntPtr))
						{
							returnValue = new byte[size];
							Marshal.Copy(dstPtr, returnValue, 0, size);
						}

						// The decrypted bytes are read as UTF-8; if no buffer came back this
						// yields an empty string.
						return System.Text.Encoding.UTF8.GetString(returnValue);
					}
					else
					{
						return "";
					}
				}
			}
			catch (Exception ex)
			{
				throw new ZaldetecTwoFishWrapperException(string.Format("DecryptToString: {0}", ex.Message));
			}
			finally
			{
                if (returnValue.Length != 0)
                {
                    unsafe { freeBuffer(dstPtr); }
                }
			}
		}

		/// <summary>
		/// Decrypts a buffer and returns the results as a buffer.
		/// </summary>
		/// <param name="source">Buffer to be decrypted.</param>
		/// <returns>A buffer of decrypted data or empty if no data.</returns>
		[HandleProcessCorruptedStateExceptions]
		public byte[] DecryptBufferToBuffer(byte[] source)
		{
			IntPtr dstPtr = new IntPtr();
			byte[] returnValue = new byte[0];

			try
			{
				unsafe
				{
					CheckKey(sKey);

					if (source.Length > 0)
					{
						int size = source.Length;

						// The managed array is copied to unmanaged memory so the native side gets
						// a stable pointer that the garbage collector cannot move.
						IntPtr srcPtr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(byte)) * source.Length);

						try
						{
							Marshal.Copy(source, 0, srcPtr, source.Length);
							// The pointer is typed char* to match the native signature, but it
							// points at raw bytes, one per element of source.
							dstPtr = decryptBufferToBuffer(sKey, (char*)srcPtr.ToPointer(), &size);
							if (dstPtr != default(IntPtr))
							{
								returnValue = new byte[size];
								Marshal.Copy(dstPtr, returnValue, 0, size);
							}
						}
						finally
						{
							// The input copy is released here whatever the native call does; the
							// output buffer is freed separately in the outer finally.
							Marshal.FreeHGlobal(srcPtr);
						}
                        
						return returnValue;
					}
					else
					{
						return new byte[0];
					}
				}
			}
			catch (Exception ex)
			{
				throw new ZaldetecTwoFishWrapperException(string.Format("DecryptBufferToBuffer: {0}", ex.Message));
			}
			finally
			{
                if (returnValue.Length != 0)
                {
                    unsafe { freeBuffer(dstPtr); }
                }
			}
		}

		/// <summary>
		/// Encrypts the buffer and returns a buffer.
		/// </summary>
		/// <param name="source">A buffer of data to be encrypted.</param>
		/// <returns>A buffer of encrypted data or empty if no data.</returns>
		[HandleProcessCorruptedStateExceptions]
		public byte[] EncryptBufferToBuffer(byte[] source)
		{
            IntPtr dstPtr = new IntPtr();
			byte[] returnValue = new byte[0];

			try
			{
				unsafe
				{
					CheckKey(sKey);

					if (source.Length > 0)
					{
						int size = source.Length;
                        
						IntPtr srcPtr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(byte)) * source.Length);

						try
						{
							Marshal.Copy(source, 0, srcPtr, source.Length);
							// On return size holds the encrypted length, which is used to size the
							// managed copy.
							dstPtr = encryptBufferToBuffer(sKey, (char*)srcPtr.ToPointer(), &size);
							if (dstPtr != default(IntPtr))
							{
								returnValue = new byte[size];
								Marshal.Copy(dstPtr, returnValue, 0, size);
							}
							return returnValue;
						}
						finally
						{
							Marshal.FreeHGlobal(srcPtr);
						}
					}
					else
					{
						return new byte[0];
					}
				}
			}
			catch (Exception ex)
			{
				throw new ZaldetecTwoFishWrapperException(string.Format("EncryptBufferToBuffer: {0}", ex.Message));
			}
			finally
			{
                if (returnValue.Length != 0)
                {
                    unsafe { freeBuffer(dstPtr); }
                }
			}
		}

		/// <summary>
		/// Encrypts a file using the provided key.
		/// </summary>
		/// <param name="key">A key to be used for encryption.</param>
		/// <param name="source">A full pathname to the file to be encrypted.</param>
		[HandleProcessCorruptedStateExceptions]
		public void EncryptFile(String key, String source)
		{
			try
			{
				unsafe
				{
					CheckKey(key);

					FileInfo sourceFileInfo = new FileInfo(source);
					// Empty files are left untouched and no temp file is created.
					if (sourceFileInfo.Length == 0)
					{
						return;
					}

					// Copy the source to a temp file, since we need to give the copyer
					// the same source and destination, we end up encrypting the source
					// directly.
					string temp = source + ".temp";
					// The native routine reads and writes different paths, so the original is
					// copied aside and the encrypted output overwrites the original path.
					File.Copy(source, temp, true);
					encryptFile(key, temp, source);
					// If encryption throws, this delete is skipped and the .temp copy of the plain
					// data stays on disk.
					File.Delete(temp);
				}
			}
			catch (Exception ex)
			{
				throw new ZaldetecTwoFishWrapperException(string.Format("EncryptFile: {0}", ex.Message));
			}
		}

		/// <summary>
		/// Decrypts a file using the provided key.
		/// </summary>
		/// <param name="key">A key to be used for decryption.</param>
		/// <param name="source">A full pathname to the file to be decrypted.</param>
		[HandleProcessCorruptedStateExceptions]
		public void DecryptFile(String key, String source)
		{
			try
			{
				unsafe
				{
					CheckKey(key);

					if (new System.IO.FileInfo(source).Length == 0)
					{
						return;
					}

					// Decrypt the source into a temp file, then copy the temp file
					// back over the source.
					string temp = source + ".temp";
					// The decrypted output goes to the .temp path and is then copied over the
					// source, so the source keeps the ciphertext until decryption has finished.
					decryptFile(key, source, temp);
					File.Copy(temp, source, true);
					// As with encryption, a failure before this line leaves the .temp file behind.
					File.Delete(temp);
				}
			}
			catch (Exception ex)
			{
				throw new ZaldetecTwoFishWrapperException(string.Format("DecryptFile: {0}", ex.Message));
			}
		}

		/// <summary>
		/// Encrypts a printable document using the static key.
		/// </summary>
		/// <param name="source">A full pathname to the printable document to be encrypted.</param>
		public void EncryptPrintFile(String source)
		{
			// Print and DPF files share the same built-in key, so either decrypt method can read
			// files made by either encrypt method.
			EncryptFile(sKey, source);
		}

		/// <summary>
		/// Decrypts the printable document using the static key.
		/// </summary>
		/// <param name="source">A full pathname to the printable document to be decrypted.</param>
		public void DecryptPrintFile(String source)
		{
			DecryptFile(sKey, source);
		}

		/// <summary>
		/// Encrypts a document that was digitally printed using the static key.
		/// </summary>
		/// <param name="source">A full pathname to the digital file to be encrypted.</param>
		public void EncryptDPFFile(String source)
		{
			EncryptFile(sKey, source);
		}

		/// <summary>
		/// Decrypts a document that was digitally printed using the static key.
		/// </summary>
		/// <param name="source">A full pathname to the digital file to be decrypted.</param>
		public void DecryptDPFFile(String source)
		{
			DecryptFile(sKey, source);
		}

		/// <summary>
		/// Checks the key to be used for encryption or decryption for improperly 
		/// encoded characters.  If the key is improperly encoded, will throw an 
		/// exception.
		/// </summary>
		/// <param name="key">Key to be used for encryption or decryption.</param>
		public void CheckKey(String key)
		{
			foreach (char value in key)
			{
				// Chars above 0xFF cannot be marshalled to the one-byte ANSI key string without
				// loss, so such keys are rejected before any native call.
				if (value > 0xFF)
				{
					// The message includes the whole key, so anything logging this exception also
					// records the key.
					throw new System.ArgumentException(string.Format(
						"There is a unicode character present: {0} ({1}) in {2}", 
						value, (int)value, key));
				}
			}
		}

		/// <summary>
		/// This exception is thrown by TwoFish when an error occurs.
		/// </summary>
		[Serializable]
		public class ZaldetecTwoFishWrapperException : Exception
		{
			/// <summary>
			/// Initialize the exception.
			/// </summary>
			public ZaldetecTwoFishWrapperException()
				: base()
			{
			}

			/// <summary>
			/// Initialize the exception with a message.
			/// </summary>
			public ZaldetecTwoFishWrapperException(string message)
				: base(message)
			{
			}

			/// <summary>
			/// Initialize the exception with an inner exception.
			/// </summary>
			public ZaldetecTwoFishWrapperException(string message, Exception inner)
				: base(message, inner)
			{
			}

			/// <summary>
			/// Initialize the exception with a serialization info and context
			/// </summary>
			protected ZaldetecTwoFishWrapperException(
				System.Runtime.Serialization.SerializationInfo info,
				System.Runtime.Serialization.StreamingContext context)
				: base(info, context)
			{
			}
		}
	}
}
