/*
 * Reads and writes whole byte buffers to a file, or to a named NTFS alternate data stream of it
 * written as "file:stream", through kernel32 CreateFile, ReadFile and WriteFile. Handles are held
 * as uint, and a failed open shows up as UInt32.MaxValue. Write first makes sure the base file
 * exists with a short text body through _PutStamp, then replaces the named stream's content. Both
 * public methods catch exceptions, log them through Xout, and return null or false.
 */
using System;
using System.Runtime.InteropServices;
using System.IO;

namespace SyvoRix.VS10X.Common
{
    public static class StreamManager
    {
        /// <summary>
        /// Win32 access, share-mode and creation-disposition flag values passed to CreateFile.
        /// </summary>
        private const uint GENERIC_WRITE = 0x40000000;
        private const uint GENERIC_READ = 0x80000000;
        private const uint FILE_SHARE_READ = 0x00000001;
        private const uint FILE_SHARE_WRITE = 0x00000002;
        private const uint CREATE_NEW = 1;
        private const uint CREATE_ALWAYS = 2;
        private const uint OPEN_EXISTING = 3;
        private const uint OPEN_ALWAYS = 4;

        /// <summary>
        /// Called with a null high-word pointer, so only the low 32 bits of the size come back.
        /// </summary>
        [DllImport("kernel32", SetLastError = true)]
        static extern uint GetFileSize(uint handle, IntPtr size);

        [DllImport("kernel32", SetLastError = true)]
        static extern uint ReadFile(uint handle, byte[] buffer, uint byteToRead, ref uint bytesRead, IntPtr lpOverlapped);

        [DllImport("kernel32", SetLastError = true)]
        static extern uint CreateFile(String filename, uint desiredAccess, uint shareMode, IntPtr attributes, uint creationDisposition, uint flagsAndAttributes, IntPtr templateFile);

        [DllImport("kernel32.dll", SetLastError = true)]
        static extern bool WriteFile(uint hFile, byte[] lpBuffer, uint nNumberOfBytesToWrite, ref uint lpNumberOfBytesWritten, IntPtr lpOverlapped);

        [DllImport("kernel32.dll", SetLastError = true)]
        static extern int CloseHandle(uint hFile);

        /// <summary>
        /// Returns null when the stream cannot be opened or an exception occurs; an existing but
        /// empty stream gives a zero-length MemoryStream.
        /// </summary>
        public static MemoryStream Read(string fileName, string streamName)
        {
            try
            {
                String FileStreamName = _GetFileStreamName(fileName, streamName);

                uint h = CreateFile(FileStreamName, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero);
                // UInt32.MaxValue is the 32-bit form of INVALID_HANDLE_VALUE, so this branch runs
                // only for a successful open.
                if (h != UInt32.MaxValue)
                {
                    uint size = GetFileSize(h, IntPtr.Zero);
                    byte[] buffer = new byte[size];
                    uint bytesRead = 0;
                    ReadFile(h, buffer, size, ref bytesRead, IntPtr.Zero);
                    CloseHandle(h);
                    return new MemoryStream(buffer);
                }
                else
                    return null;
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
                return null;
            }
        }

        private static String _GetFileStreamName(String fileName, String streamName)
        {
            // For example, ("C:\a\x.vs10x", "data") gives "C:\a\x.vs10x:data", while a null or
            // empty stream name targets the file itself.
            if (streamName != null && streamName.Length > 0)
                return fileName + ":" + streamName;

            return fileName;
        }

        /// <summary>
        /// Probes the base file by opening it for reading; only if that fails does it create the
        /// file and write the stamp text, and an existing file is left untouched apart from closing
        /// the probe handle.
        /// </summary>
        private static void _PutStamp(string fileName)
        {
            try
            {
                uint handleCheck = CreateFile(fileName, GENERIC_READ, FILE_SHARE_READ, IntPtr.Zero, OPEN_EXISTING, 0, IntPtr.Zero);
                if ( handleCheck == UInt32.MaxValue )
                {
                    uint handleOut = CreateFile(fileName, GENERIC_WRITE, FILE_SHARE_WRITE, IntPtr.Zero, CREATE_ALWAYS, 0, IntPtr.Zero);
                    String stamp = "This file contains Alternate Data Streams, storing configuration information used by CodeSMART 10 and VS10X Extensions.\n\nPLEASE DO NOT DELETE.";
                    
                    char[] charArray = stamp.ToCharArray();
                    byte[] byteArray = new byte[charArray.GetLength(0)];
                    // Each char is narrowed to its low byte, which keeps ASCII text at one byte
                    // per character.
                    for (int i = 0; i < charArray.GetLength(0); i++)
                        byteArray[i] = (byte)charArray[i];

                    uint bytesWritten = 0;
                    WriteFile(handleOut, byteArray, (uint)byteArray.Length, ref bytesWritten, IntPtr.Zero);
                    CloseHandle(handleOut);
                }
                else
                {
                    CloseHandle(handleCheck);
                }
            }
            catch (Exception ex)
            {
                Xout.LogExc(ex);
            }
        }

        /// <summary>
        /// CREATE_ALWAYS replaces any earlier content of the named stream, and the result is
        /// WriteFile's return value. With an empty stream name the target is the base file, so the
        /// stamp just written is overwritten by the data.
        /// </summary>
        public static bool Write(MemoryStream stream, string fileName, string streamName)
        {
            try
            {
                _PutStamp(fileName);
                String FileStreamName = _GetFileStreamName(fileName, streamName);

                uint h = CreateFile(FileStreamName, GENERIC_WRITE, FILE_SHARE_WRITE, IntPtr.Zero, CREATE_ALWAYS, 0, IntPtr.Zero);
                // ToArray copies the entire contents regardless of Position, so callers need not
                // rewind the stream after serializing into it.
                byte[] buffer = stream.ToArray();
                uint bytesWritten = 0;
                bool success = WriteFile(h, buffer, (uint)buffer.Length, ref bytesWritten, IntPtr.Zero);
                CloseHandle(h);
                return success;
            }
            catch(Exception ex)
            {
                Xout.LogExc(ex);
                return false;
            }
        }
    }
}
