// Stand-in for Chilkat's Zip component (Chilkat.Zip, Chilkat.ZipEntry): password-protected zip
// archives in memory and on disk, handed on to SharpZipLib. Passwords use classic zip encryption.
using System;
using System.Collections.Generic;
using System.IO;
using ICSharpCode.SharpZipLib.Zip;

namespace Chilkat
{
    public sealed class Zip : IDisposable
    {
        private readonly List<ZipEntry> mEntries = new List<ZipEntry>();
        private string mFileName = "";
        private string mPassword = "";

        /// <summary>Folder for temporary files; the archives are built in memory, so it is only kept.</summary>
        public string TempDir { get; set; }

        public bool PasswordProtect { get; set; }

        /// <summary>
        /// LastErrorText is written only when a call fails and keeps that message through later
        /// successful calls, unlike Chilkat, which rewrites it on every method call.
        /// </summary>
        public string LastErrorText { get; private set; } = "";

        internal string Password { get { return mPassword; } }

        /// <summary>
        /// This stand-in holds no unlock codes and checks none, so it answers False; the zip calls
        /// below do not depend on it.
        /// </summary>
        public bool UnlockComponent(string unlockCode)
        {
            return false;
        }

        public void SetPassword(string password)
        {
            mPassword = password ?? "";
        }

        /// <summary>Starts an empty archive that WriteZipAndClose writes to fileName.</summary>
        public bool NewZip(string fileName)
        {
            CloseZip();
            mFileName = fileName;
            return true;
        }

        public bool OpenZip(string fileName)
        {
            try
            {
                return Load(File.ReadAllBytes(fileName), fileName);
            }
            catch (Exception ex)
            {
                LastErrorText = ex.Message;
                return false;
            }
        }

        public bool OpenFromMemory(byte[] data)
        {
            return Load(data, "");
        }

        private bool Load(byte[] data, string fileName)
        {
            CloseZip();
            try
            {
                using (var zf = new ZipFile(new MemoryStream(data, false)))
                {
                    foreach (ICSharpCode.SharpZipLib.Zip.ZipEntry e in zf)
                    {
                        // Only file entries are kept, so directory entries are skipped and
                        // GetEntryByIndex counts files alone, unlike Chilkat, where directories
                        // are entries too (ZipEntry.IsDirectory).
                        if (e.IsFile) mEntries.Add(new ZipEntry(this, e.Name, data, e.ZipFileIndex));
                    }
                }
                mFileName = fileName;
                return true;
            }
            catch (Exception ex)
            {
                CloseZip();
                LastErrorText = ex.Message;
                return false;
            }
        }

        public ZipEntry AppendData(string fileName, byte[] data)
        {
            var entry = new ZipEntry(this, fileName, (byte[])data.Clone());
            mEntries.Add(entry);
            return entry;
        }

        public ZipEntry GetEntryByIndex(int index)
        {
            return index >= 0 && index < mEntries.Count ? mEntries[index] : null;
        }

        public byte[] WriteToMemory()
        {
            var ms = new MemoryStream();
            using (var zos = new ZipOutputStream(ms))
            {
                zos.IsStreamOwner = false;
                if (PasswordProtect && mPassword.Length > 0) zos.Password = mPassword;
                foreach (var entry in mEntries)
                {
                    byte[] data = entry.Inflate();
                    zos.PutNextEntry(new ICSharpCode.SharpZipLib.Zip.ZipEntry(ZipEntry.CleanName(entry.FileName)) { DateTime = DateTime.Now, Size = data.Length });
                    zos.Write(data, 0, data.Length);
                    zos.CloseEntry();
                }
                zos.Finish();
            }
            return ms.ToArray();
        }

        public bool WriteZipAndClose()
        {
            try
            {
                File.WriteAllBytes(mFileName, WriteToMemory());
                CloseZip();
                return true;
            }
            catch (Exception ex)
            {
                LastErrorText = ex.Message;
                return false;
            }
        }

        /// <summary>Extracts every file below dirPath and returns how many; -1 on an error.</summary>
        public int Unzip(string dirPath)
        {
            try
            {
                string root = Path.GetFullPath(dirPath);
                string rootSlash = root.EndsWith(Path.DirectorySeparatorChar.ToString()) ? root : root + Path.DirectorySeparatorChar;
                int count = 0;
                foreach (var entry in mEntries)
                {
                    string target = Path.GetFullPath(Path.Combine(root, ZipEntry.CleanName(entry.FileName).Replace('/', Path.DirectorySeparatorChar)));
                    if (!target.StartsWith(rootSlash, StringComparison.Ordinal))
                        throw new InvalidDataException("Entry outside the target folder: " + entry.FileName);
                    Directory.CreateDirectory(Path.GetDirectoryName(target));
                    File.WriteAllBytes(target, entry.Inflate());
                    count++;
                }
                return count;
            }
            catch (Exception ex)
            {
                LastErrorText = ex.Message;
                return -1;
            }
        }

        public void CloseZip()
        {
            mEntries.Clear();
            mFileName = "";
        }

        public void Dispose()
        {
            CloseZip();
        }
    }

    public sealed class ZipEntry
    {
        private readonly Zip mOwner;
        private readonly byte[] mData;
        private readonly byte[] mArchive;
        private readonly long mIndex;

        internal ZipEntry(Zip owner, string fileName, byte[] data)
        {
            mOwner = owner;
            FileName = fileName;
            mData = data;
        }

        internal ZipEntry(Zip owner, string fileName, byte[] archive, long index)
        {
            mOwner = owner;
            FileName = fileName;
            mArchive = archive;
            mIndex = index;
        }

        internal string FileName { get; private set; }

        /// <summary>The entry's uncompressed bytes, decrypted with the archive's password.</summary>
        public byte[] Inflate()
        {
            if (mData != null) return (byte[])mData.Clone();
            using (var zf = new ZipFile(new MemoryStream(mArchive, false)))
            {
                if (mOwner.Password.Length > 0) zf.Password = mOwner.Password;
                using (var s = zf.GetInputStream(mIndex))
                using (var ms = new MemoryStream())
                {
                    s.CopyTo(ms);
                    return ms.ToArray();
                }
            }
        }

        internal static string CleanName(string name)
        {
            return name.Replace('\\', '/').TrimStart('/');
        }
    }
}
