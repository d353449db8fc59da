// Stand-in for ComponentOne C1Zip (C1.C1Zip): zip files read and written through System.IO.Compression.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;

namespace C1.C1Zip
{
    /// <summary>
    /// Wraps a System.IO.Compression ZipArchive, opened in Update mode over a file or a caller's
    /// stream. The entry collection lists, adds and extracts entries through the Archive property,
    /// and it first deletes any entry with the same name, ignoring case, before adding one. Archive
    /// throws until Open, the file constructor or the stream constructor has run, and again after
    /// Close.
    /// </summary>
    public class C1ZipFile
    {
        Stream stream; ZipArchive archive; bool ownStream;

        public C1ZipFile() { Entries = new C1ZipEntryCollection(this); }
        /// <summary>Opens a zip file; create = True starts a new, empty one.</summary>
        public C1ZipFile(string fileName, bool create) : this() { if (create) Create(fileName); else Open(fileName); }
        public C1ZipFile(Stream stream, bool create) : this()
        {
            this.stream = stream; ownStream = false;
            if (create) stream.SetLength(0);
            archive = new ZipArchive(stream, ZipArchiveMode.Update, true);
        }

        public C1ZipEntryCollection Entries { get; }

        void Create(string fileName)
        {
            Close();
            stream = new FileStream(fileName, FileMode.Create, FileAccess.ReadWrite); ownStream = true;
            archive = new ZipArchive(stream, ZipArchiveMode.Update, true);
        }

        public void Open(string fileName)
        {
            Close();
            stream = new FileStream(fileName, FileMode.OpenOrCreate, FileAccess.ReadWrite); ownStream = true;
            archive = new ZipArchive(stream, ZipArchiveMode.Update, true);
        }

        /// <summary>Writes the archive out and releases the file.</summary>
        public void Close()
        {
            if (archive != null) { archive.Dispose(); archive = null; }
            if (stream != null) { if (ownStream) stream.Dispose(); else stream.Flush(); stream = null; }
        }

        public static bool IsZipFile(string fileName)
        {
            try
            {
                if (!File.Exists(fileName)) return false;
                using (var z = ZipFile.OpenRead(fileName)) return true;
            }
            catch (InvalidDataException) { return false; }
        }

        internal ZipArchive Archive
        {
            get { if (archive == null) throw new InvalidOperationException("No zip file is open."); return archive; }
        }
    }

    public class C1ZipEntry
    {
        internal C1ZipEntry(ZipArchiveEntry e) { FileName = e.FullName; }
        public string FileName { get; }
    }

    public class C1ZipEntryCollection : IEnumerable
    {
        readonly C1ZipFile zip;
        internal C1ZipEntryCollection(C1ZipFile z) { zip = z; }

        /// <summary>Adds a file under its own name, replacing an entry of that name.</summary>
        public void Add(string fileName)
        {
            string entryName = Path.GetFileName(fileName);
            Remove(entryName);
            zip.Archive.CreateEntryFromFile(fileName, entryName, CompressionLevel.Optimal);
        }

        /// <summary>Adds the rest of a stream as an entry.</summary>
        public void Add(Stream source, string entryName)
        {
            Remove(entryName);
            using (var o = zip.Archive.CreateEntry(entryName, CompressionLevel.Optimal).Open()) source.CopyTo(o);
        }

        void Remove(string entryName)
        {
            foreach (var e in zip.Archive.Entries.Where(x => string.Equals(x.FullName, entryName, StringComparison.OrdinalIgnoreCase)).ToList()) e.Delete();
        }

        /// <summary>Extracts every entry below a folder, overwriting files already there.</summary>
        public void ExtractFolder(string folder)
        {
            foreach (var e in zip.Archive.Entries)
            {
                string target = Path.Combine(folder, e.FullName.Replace('\\', '/'));
                if (e.FullName.EndsWith("/")) { Directory.CreateDirectory(target); continue; }
                Directory.CreateDirectory(Path.GetDirectoryName(target));
                e.ExtractToFile(target, true);
            }
        }

        public IEnumerator GetEnumerator() { return zip.Archive.Entries.Select(e => new C1ZipEntry(e)).ToList().GetEnumerator(); }
    }
}
