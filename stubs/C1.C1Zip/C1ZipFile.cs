// Stand-in for ComponentOne C1Zip (C1.C1Zip): C1ZipFile writes real zip archives (optionally
// password-protected, classic zip encryption) through SharpZipLib. Written from the callers in NORMENIA.
using System;
using System.IO;
using ICSharpCode.SharpZipLib.Zip;

namespace C1.C1Zip
{
    public class ZipProgressEventArgs : EventArgs
    {
        public ZipProgressEventArgs(string fileName, long position, long fileLength)
        {
            FileName = fileName;
            Position = position;
            FileLength = fileLength;
        }

        public string FileName { get; }
        public long Position { get; }
        public long FileLength { get; }
    }

    public delegate void ZipProgressEventHandler(object sender, ZipProgressEventArgs e);

    public class C1ZipFile
    {
        public C1ZipFile()
        {
            Entries = new C1ZipEntryCollection(this);
        }

        /// <summary>Password used for the entries added from now on (null or empty: none).</summary>
        public string Password { get; set; }

        public C1ZipEntryCollection Entries { get; }

        /// <summary>Path of the archive this object writes to, or null when closed.</summary>
        public string FileName { get; private set; }

        public event ZipProgressEventHandler Progress;

        /// <summary>Creates a new, empty archive (an existing file is overwritten).</summary>
        public void Create(string fileName)
        {
            using (ZipFile zip = ZipFile.Create(fileName))
            {
                zip.BeginUpdate();
                zip.CommitUpdate();
            }
            FileName = fileName;
        }

        public void Close()
        {
            FileName = null;
        }

        internal void AddFile(string sourceFile, string entryName)
        {
            if (FileName == null)
                throw new InvalidOperationException("No zip file is open.");
            var info = new FileInfo(sourceFile);
            if (!info.Exists)
                throw new FileNotFoundException("File not found.", sourceFile);
            using (ZipFile zip = new ZipFile(FileName))
            {
                if (!string.IsNullOrEmpty(Password))
                    zip.Password = Password;
                zip.BeginUpdate();
                zip.Add(new ProgressSource(this, info), ZipEntry.CleanName(entryName));
                zip.CommitUpdate();
            }
        }

        internal void OnProgress(ZipProgressEventArgs e)
        {
            Progress?.Invoke(this, e);
        }

        // Source of one entry: reads the file and reports the read position as progress.
        private sealed class ProgressSource : IStaticDataSource
        {
            private readonly C1ZipFile owner;
            private readonly FileInfo file;

            public ProgressSource(C1ZipFile owner, FileInfo file)
            {
                this.owner = owner;
                this.file = file;
            }

            public Stream GetSource()
            {
                return new ProgressStream(owner, file);
            }
        }

        private sealed class ProgressStream : FileStream
        {
            private readonly C1ZipFile owner;
            private readonly string name;

            public ProgressStream(C1ZipFile owner, FileInfo file)
                : base(file.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            {
                this.owner = owner;
                name = file.FullName;
            }

            public override int Read(byte[] array, int offset, int count)
            {
                int n = base.Read(array, offset, count);
                owner.OnProgress(new ZipProgressEventArgs(name, Position, Length));
                return n;
            }
        }
    }

    public class C1ZipEntryCollection
    {
        private readonly C1ZipFile owner;

        internal C1ZipEntryCollection(C1ZipFile owner)
        {
            this.owner = owner;
        }

        /// <summary>Compresses the file into the archive as an entry named after the file (no folder).</summary>
        public void Add(string fileName)
        {
            owner.AddFile(fileName, Path.GetFileName(fileName));
        }
    }
}
