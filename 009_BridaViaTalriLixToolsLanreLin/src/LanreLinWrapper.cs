using System;
using System.Runtime.InteropServices;
using System.IO;
using System.Security;
using System.Runtime.ExceptionServices;
using System.Text;

namespace BridaVia.TalriLix.Tools.LanreLin
{
    public class LanreLinWrapper
    {
        #region Constants

        private const string ZALDETEC_FISH_LIB_DLL = "LanreLinLib.dll";

        private const string S_KEY = "CHANGE_ME_KEY_16";

        #endregion

        #region Static Members
        private static bool initialized = false;

        /// <summary>
        /// Exceptions thrown by the TwoFish Encryption library.
        /// </summary>
        [Serializable]
        public class ZaldetecTwoFishWrapperException : Exception
        {
            public ZaldetecTwoFishWrapperException()
            {
            }
            public ZaldetecTwoFishWrapperException(string message)
                : base(message)
            {
            }
            public ZaldetecTwoFishWrapperException(string message, Exception inner)
                : base(message, inner)
            {
            }
            protected ZaldetecTwoFishWrapperException(
                System.Runtime.Serialization.SerializationInfo info,
                System.Runtime.Serialization.StreamingContext context)
                : base(info, context) { }
        }

        #endregion        
        
        #region C++ Bindings

        /// <summary>
        /// Call TwoFish LanreLinLib to initialize.
        /// Unmanaged
        /// </summary>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static extern void init();

        /// <summary>
        /// Call TwoFish LanreLinLib to shut down.
        /// Unmanaged
        /// </summary>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static extern void destroy();

        /// <summary>
        /// Call TwoFish LanreLinLib to encrypt a file; 
        /// meant to create dpf files - should be encrypted once 
        /// </summary>
        /// <param name="keyBytes">encryption key, must treat as ASCII-7</param>
        /// <param name="srcFile">path to the source fileto encrypt</param>
        /// <param name="dstFile">path to the destination file to write output encrypted file</param>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static extern void encryptFile(string keyBytes, string srcFile, string dstFile);

        /// <summary>
        /// Call TwoFish LanreLinLib to decrypt a file; 
        /// meant to decrypt dpf files when loading into a print player 
        /// </summary>
        /// <param name="keyBytes">encryption key, must treat as ASCII-7</param>
        /// <param name="srcFile">path to the source file to decrypt</param>
        /// <param name="dstFile">path to the destination file to write output decrypted file</param>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static extern void decryptFile(string keyBytes, string srcFile, string dstFile);

        /// <summary>
        /// Call TwoFish LanreLinLib to load a file into a buffer; encrypts the contents into memory 
        /// </summary>
        /// <param name="keyBytes">encryption key, must treat as ASCII-7</param>
        /// <param name="srcFile">path to the source file to load</param>
        /// <param name="fileSize">size of the file loaded into the buffer</param>
        /// <returns>pointer to the buffer loaded into memory</returns>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static unsafe extern byte* encryptToBuffer(string keyBytes, string srcFile, int* fileSize);

        /// <summary>
        /// Call TwoFish LanreLinLib to load a file a buffer; decrypts the contents into memory 
        /// </summary>
        /// <param name="keyBytes">encryption key, must treat as ASCII-7</param>
        /// <param name="srcFile">path to the source file to load</param>
        /// <param name="fileSize">size of the file loaded into the buffer; will be different than the file size due to encryption block inflation</param>
        /// <returns>pointer to the buffer loaded into memory</returns>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static unsafe extern byte* decryptToBuffer(string keyBytes, string srcFile, int* fileSize);

        /// <summary>
        /// Call TwoFish LanreLinLib to decrypt a buffer into another buffer
        /// </summary>
        /// <param name="keyBytes">encryption key, must treat as ASCII-7</param>
        /// <param name="srcBuffer">buffer to decrypt into another buffer</param>
        /// <param name="bufferSize">size of the buffer being decrypted - returned as the new size of the decrypted buffer</param>
        /// <returns>pointer to the buffer loaded into memory</returns>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static unsafe extern byte* decryptBufferToBuffer(string keyBytes, char* srcBuffer, int* bufferSize);

        /// <summary>
        /// Call TwoFish LanreLinLib to encrypt a buffer into another buffer
        /// </summary>
        /// <param name="keyBytes">encryption key, must treat as ASCII-7</param>
        /// <param name="srcBuffer">buffer to encrypt into another buffer</param>
        /// <param name="bufferSize">size of the buffer being encrypted - returned as the new size of the encrypted buffer</param>
        /// <returns>pointer to the buffer loaded into memory</returns>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static unsafe extern byte* encryptBufferToBuffer(string keyBytes, char* srcBuffer, int* bufferSize);

        /// <summary>
        /// Call TwoFish LanreLinLib to free memory allocated by C++ lib
        /// </summary>                
        /// <param name="buffer">allocated memory from previous call to encrypt/decrypt to buffer</param>
        [DllImport(ZALDETEC_FISH_LIB_DLL, CallingConvention = CallingConvention.Cdecl)]
        private static unsafe extern void freeBuffer(byte* buffer);

        #endregion

        #region C# Interfaces

        /// <summary>
        /// Construct and intialize twofish if necessary
        /// </summary>
        public LanreLinWrapper()
        {
            // Every instance shares the one static initialisation. Constructing more wrappers
            // never calls init() a second time unless DestroyTwoFishLibrary ran in between.
            InitializeTwoFishLibrary();
        }

        /// <summary>
        /// Publically accessible to allow preloading of the TwoFish DLL
        /// </summary>
        public static void InitializeTwoFishLibrary()
        {
            if (!initialized)
            {
                // The flag is set before init() runs, so if init throws, later calls will not try
                // it again. The flag is static and unsynchronised, so two threads constructing
                // wrappers at the same time could both reach init().
                initialized = true;
                init();
            }
        }

        /// <summary>
        /// Publically accessible to allow raii switchover for unload of the dll
        /// </summary>
        public static void DestroyTwoFishLibrary()
        {
            if (initialized)
            {
                // The flag is cleared before destroy() runs. A later constructor call or
                // InitializeTwoFishLibrary will call init() again, so the library can be shut down
                // and brought back up.
                initialized = false;
                destroy();
            }
        }


        /// <summary>
        /// Call our C++ library to EncryptToBuffer
        /// </summary>
        /// <param name="filePath">path to the source file</param>
        /// <returns>c# ready array with file contents in TwoFish encrypted state</returns>
        [HandleProcessCorruptedStateExceptions]
        public unsafe byte[] EncryptToBuffer(string filePath)
        {
            // unmanagedBuffer starts as null so the finally block has a defined value even if the
            // code fails before the native call.
            byte* unmanagedBuffer = null;
            byte[] managedBuffer = new byte[0];

            try
            {
                CheckKey(S_KEY);

                // The file must exist, or FileInfo.Length throws and the error comes out as a
                // ZaldetecTwoFishWrapperException. The length is cast to int and then handed to the
                // native call by pointer, which overwrites it with the output size. The managed
                // array is sized from that returned value, not from the file on disk.
                int fileSize = (int)new FileInfo(filePath).Length;
                if (fileSize == 0)
                {
                    return new byte[0];
                }

                // Actually perform the load
                unmanagedBuffer = encryptToBuffer(S_KEY, filePath, &fileSize);

                if (unmanagedBuffer != null)
                {
                    managedBuffer = new byte[fileSize];
                    Marshal.Copy((System.IntPtr)unmanagedBuffer, managedBuffer, 0, fileSize);
                }

                return managedBuffer;
            }
            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("EncryptToBuffer: " + e.Message);
            }

            finally
            {
                // The native buffer goes back to freeBuffer only when a non-empty managed copy was
                // made. The early return for an empty file and a null native result both leave
                // managedBuffer empty, so freeBuffer is not called in those cases.
                if (managedBuffer.Length != 0)
                {
                    // Free the buffer
                    freeBuffer(unmanagedBuffer);
                }
            }
        }

        /// <summary>
        /// Call our C++ library to DecryptToBuffer
        /// </summary>
        /// <param name="filePath">path to the source file</param>
        /// <returns>c# ready array with file contents, hopfully decrypted correctly</returns>
        [HandleProcessCorruptedStateExceptions]
        public unsafe byte[] DecryptToBuffer(string filePath)
        {
            byte* unmanagedBuffer = null;
            byte[] managedBuffer = new byte[0];

            try
            {
                CheckKey(S_KEY);

                int fileSize = (int)new FileInfo(filePath).Length;
                if (fileSize == 0)
                {
                    return new byte[0];
                }

                // Actually perform the load
                unmanagedBuffer = decryptToBuffer(S_KEY, filePath, &fileSize);

                if (unmanagedBuffer != null )
                {
                    managedBuffer = new byte[fileSize];
                    Marshal.Copy((System.IntPtr)unmanagedBuffer, managedBuffer, 0, fileSize);
                }

                return managedBuffer;
            }
            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("DecryptToBuffer: " + e.Message);
            }

            finally
            {
                if (managedBuffer.Length != 0)
                {
                    // Free the buffer
                    freeBuffer(unmanagedBuffer);
                }
            }
        }

        /// <summary>
        /// Call our C++ library to load a file and decrypt it to buffer and return it as a string
        /// </summary>
        /// <param name="filePath">path to the file to decrypt into memory</param>
        /// <returns>a string containing UTF8 text of the destination</returns>
        [HandleProcessCorruptedStateExceptions]
        public unsafe string DecryptToString(string filePath)
        {
            byte* unmanagedBuffer = null;
            byte[] managedBuffer = new byte[0];

            try
            {
                CheckKey(S_KEY);

                int fileSize = (int)new FileInfo(filePath).Length;
                if (fileSize == 0)
                {
                    // An empty file returns an empty string without calling the native library.
                    return "";
                }

                // Actually perform the load
                unmanagedBuffer = decryptToBuffer(S_KEY, filePath, &fileSize);

                if (unmanagedBuffer != null)
                {
                    managedBuffer = new byte[fileSize];
                    Marshal.Copy((System.IntPtr)unmanagedBuffer, managedBuffer, 0, fileSize);
                }

                // A null native result leaves managedBuffer empty, so this returns an empty string
                // rather than throwing.
                return Encoding.UTF8.GetString(managedBuffer);
            }
            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("DecryptToString: " + e.Message);
            }

            finally
            {
                if (managedBuffer.Length != 0)
                {
                    // Free the buffer
                    freeBuffer(unmanagedBuffer);
                }
            }
        }

        /// <summary>
        /// Call our C++ library to decrypt a buffer
        /// </summary>
        /// <param name="source">buffer to decrypt and copy to another buffer</param>
        /// <returns>buffer of decrypted data</returns>
        [HandleProcessCorruptedStateExceptions]
        public unsafe byte[] DecryptBufferToBuffer(byte[] source)
        {
            byte* unmanagedBuffer = null;
            byte[] managedBuffer = new byte[0];

            try
            {
                CheckKey(S_KEY);

                // An empty array returns without allocating unmanaged memory or calling the native
                // library. A null source throws NullReferenceException, which is wrapped in
                // ZaldetecTwoFishWrapperException.
                if (source.Length == 0)
                {
                    return new byte[0];
                }

                int bufferSize = source.Length;

                // The managed array is copied into unmanaged HGlobal memory so the native side
                // gets a fixed pointer that the garbage collector will not move.
                // Marshal.SizeOf(byte) is 1, so for a 10-byte source this allocates 10 bytes.
                IntPtr unmanagedPointer = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(byte)) * source.Length);

                try
                {
                    Marshal.Copy(source, 0, unmanagedPointer, source.Length);

                    // Actually perform the load
                    unmanagedBuffer = decryptBufferToBuffer(S_KEY, (char*)unmanagedPointer.ToPointer(), &bufferSize);

                    if (unmanagedBuffer != null)
                    {
                        managedBuffer = new byte[bufferSize];
                        Marshal.Copy((System.IntPtr)unmanagedBuffer, managedBuffer, 0, bufferSize);
                    }

                }

                finally
                {

                    // The input copy is released here whether or not the native call succeeded.
                    // The output buffer is separate, owned by the native library, and released in
                    // the outer finally.
                    Marshal.FreeHGlobal(unmanagedPointer);

                }
                return managedBuffer;
            }
            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("DecryptBufferToBuffer: " + e.Message);
            }

            finally
            {
                if (managedBuffer.Length != 0)
                {
                    // Free the buffer
                    freeBuffer(unmanagedBuffer);
                }
            }
        }

        /// <summary>
        /// Call our C++ library to encrypt from buffer to buffer
        /// </summary>
        /// <param name="source">buffer to encrypt and copy to another buffer</param>
        /// <returns>buffer of encrypted data</returns>
        [HandleProcessCorruptedStateExceptions]
        public unsafe byte[] EncryptBufferToBuffer(byte[] source)
        {
            byte* unmanagedBuffer = null;
            byte[] managedBuffer = new byte[0];

            try
            {
                CheckKey(S_KEY);

                // An empty array returns without allocating unmanaged memory or calling the native
                // library. A null source throws NullReferenceException, which is wrapped in
                // ZaldetecTwoFishWrapperException.
                if (source.Length == 0)
                {
                    return new byte[0];
                }

                int bufferSize = source.Length;

                IntPtr unmanagedPointer = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(byte)) * source.Length);

                try
                {
                    Marshal.Copy(source, 0, unmanagedPointer, source.Length);

                    // Actually perform the load
                    unmanagedBuffer = encryptBufferToBuffer(S_KEY, (char*)unmanagedPointer.ToPointer(), &bufferSize);

                    if (unmanagedBuffer != null)
                    {
                        managedBuffer = new byte[bufferSize];
                        Marshal.Copy((System.IntPtr)unmanagedBuffer, managedBuffer, 0, bufferSize);
                    }

                    return managedBuffer;

                }

                finally
                {

                    // The input copy is released here before the outer finally frees the native
                    // output buffer.
                    Marshal.FreeHGlobal(unmanagedPointer);

                }
            }
            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("EncryptBufferToBuffer: " + e.Message);
            }

            finally
            {
                if (managedBuffer.Length != 0)
                {
                    // Free the buffer
                    freeBuffer(unmanagedBuffer);
                }
            }
        }

        /// <summary>
        /// Call our C++ library to encrypt a file in place
        /// </summary>
        /// <param name="key">encryption key, must treat as ASCII-7</param>
        /// <param name="filePath">path to the file to encrypt in place</param>
        [HandleProcessCorruptedStateExceptions]
        public void EncryptFile(string key, string filePath)
        {
            try
            {
                CheckKey(key);

                // If we don't want to do anything for 0 size files
                if (new FileInfo(filePath).Length == 0)
                {
                    // A zero-length file is left as it is, so no temp file is created and the
                    // native library is never called.
                    return;
                }

                // The bizzare copy source behavior - we cannot read/write from same file - not even sure if this is the correct way to go about this - there may be a simpler / more trustworthy approach
                string tmpFilePath = filePath + ".temp";
                // The native encryptFile reads from and writes to different paths. The plain text
                // is copied aside first and encrypted back onto the original path. Copy overwrites
                // any existing .temp file. If the native call throws, the .temp copy holding the
                // plain text stays on disk.
                System.IO.File.Copy(filePath, tmpFilePath, true);

                // Source and destination are swapped relative to DecryptFile: here the temp copy
                // is the input and the original path is the output.
                encryptFile(key, tmpFilePath, filePath);

                System.IO.File.Delete(tmpFilePath);
            }

            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("EncryptFile: " + e.Message);
            }
        }

        /// <summary>
        /// Call our C++ library to decrypt a file in place
        /// </summary>
        /// <param name="key">encryption key, must treat as ASCII-7</param>
        /// <param name="filePath">path to the file to decrypt in place</param>
        [HandleProcessCorruptedStateExceptions]
        public void DecryptFile(string key, string filePath)
        {
            try
            {
                CheckKey(key);

                // If we don't want to do anything for 0 size files
                if (new FileInfo(filePath).Length == 0)
                {
                    // A zero-length file is returned unchanged, matching EncryptFile.
                    return;
                }

                // The bizzare copy source behavior - we cannot read/write from same file - not even sure if this is the correct way to go about this - there may be a simpler / more trustworthy approach
                string tmpFilePath = filePath + ".temp";

                // Actually perform the decryption
                decryptFile(key, filePath, tmpFilePath);

                // Simply copy the handled file over the normal file once complete
                System.IO.File.Copy(tmpFilePath, filePath, true);

                // Decryption runs in the other order. The native call reads the original and
                // writes the temp file, and then the temp file is copied over the original. If
                // decryptFile throws, the original is left encrypted and untouched.
                System.IO.File.Delete(tmpFilePath);
            }

            catch (Exception e)
            {
                throw new ZaldetecTwoFishWrapperException("DecryptFile: " + e.Message);
            }
        }

        /// <summary>
        /// Encrypt a print file in place
        /// </summary>
        /// <param name="filePath">path to the print file to encrypt</param>
        public void EncryptPrintFile(string filePath)
        {
            // Print files and dpf files use the same built-in key, so a file encrypted by one of
            // these methods can be decrypted by the other.
            this.EncryptFile(S_KEY, filePath);
        }

        /// <summary>
        /// Decrypt a print file in place
        /// </summary>
        /// <param name="filePath">path to the file to decrypt in place</param>
        public void DecryptPrintFile(string filePath)
        {
            this.DecryptFile(S_KEY, filePath);
        }

        /// <summary>
        /// Encrypt a dpf file in place
        /// </summary>
        /// <param name="filePath">path to the source file to encrypt</param>
        public void EncryptDpfFile(string filePath)
        {
            this.EncryptFile(S_KEY, filePath);
        }

        /// <summary>
        /// Decrypt a dpf file in place
        /// </summary>
        /// <param name="filePath">path to the file to decrypt in place</param>
        public void DecryptDpfFile(string filePath)
        {
            this.DecryptFile(S_KEY, filePath);
        }

        /// <summary>
        /// Tell the caller if they used any unicode
        /// </summary>
        /// <param name="key">key to check for encrypt/decrypt</param>
        private void CheckKey(string key)
        {
            // An empty key passes this check. A null key throws NullReferenceException, which
            // callers wrap in ZaldetecTwoFishWrapperException.
            foreach (char c in key)
            {
                // Only characters above 255 are rejected, so Latin-1 values from 128 to 255 pass.
                // Key strings are marshalled with the default ANSI setting of DllImport, so each
                // character becomes one byte on the native side.
                if (c > 255)
                {
                    throw new ArgumentException(string.Format("There is a unicode character present: {0} ({1}) in the key", c, (int)c));
                }
            }
        }

        #endregion
    }
}
