// Stand-in for the ComponentOne C1Zip streams (namespace C1.C1Zip): C1ZStreamWriter compresses what
// is written to it into a base stream, C1ZStreamReader reads it back; built on System.IO.Compression.
using System;
using System.IO;
using System.IO.Compression;

namespace C1.C1Zip
{
    public enum CompressionLevelEnum { NoCompression = 0, BestSpeed = 1, DefaultCompression = 6, BestCompression = 9 }

    /// <summary>
    /// Compresses the bytes written to it into the base stream as one deflate stream. Flush writes
    /// everything so far as a complete stream (rewritten from the start position when the base stream
    /// can seek, else once when the writer is closed), so a reader can take it back without a Close.
    /// </summary>
    public class C1ZStreamWriter : Stream
    {
        private readonly Stream baseStream;
        private readonly CompressionLevel level;
        private readonly MemoryStream buffer = new MemoryStream();
        private readonly long start;
        private bool dirty;

        public C1ZStreamWriter(Stream baseStream, CompressionLevelEnum level, bool zip)
        {
            this.baseStream = baseStream;
            this.level = level == CompressionLevelEnum.NoCompression ? CompressionLevel.NoCompression
                : level <= CompressionLevelEnum.BestSpeed ? CompressionLevel.Fastest : CompressionLevel.Optimal;
            start = baseStream.CanSeek ? baseStream.Position : -1;
        }

        public override bool CanRead => false;
        public override bool CanSeek => false;
        public override bool CanWrite => true;
        public override long Length => throw new NotSupportedException();
        public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
        public override void Write(byte[] data, int offset, int count) { buffer.Write(data, offset, count); dirty = true; }
        public override void Flush() { if (start >= 0) WriteOut(); }
        public override int Read(byte[] data, int offset, int count) => throw new NotSupportedException();
        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
        public override void SetLength(long value) => throw new NotSupportedException();

        private void WriteOut()
        {
            if (!dirty) return;
            if (start >= 0) { baseStream.Position = start; baseStream.SetLength(start); }
            using (var deflate = new DeflateStream(baseStream, level, true))
                deflate.Write(buffer.GetBuffer(), 0, (int)buffer.Length);
            baseStream.Flush();
            dirty = false;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) WriteOut();
            base.Dispose(disposing);
        }
    }

    /// <summary>Reads back what a <see cref="C1ZStreamWriter"/> wrote.</summary>
    public class C1ZStreamReader : Stream
    {
        private readonly DeflateStream inflate;

        public C1ZStreamReader(Stream baseStream, bool zip)
        {
            inflate = new DeflateStream(baseStream, CompressionMode.Decompress, true);
        }

        public override bool CanRead => true;
        public override bool CanSeek => false;
        public override bool CanWrite => false;
        public override long Length => throw new NotSupportedException();
        public override long Position { get => throw new NotSupportedException(); set => throw new NotSupportedException(); }
        public override int Read(byte[] buffer, int offset, int count) => inflate.Read(buffer, offset, count);
        public override void Flush() { }
        public override void Write(byte[] buffer, int offset, int count) => throw new NotSupportedException();
        public override long Seek(long offset, SeekOrigin origin) => throw new NotSupportedException();
        public override void SetLength(long value) => throw new NotSupportedException();

        protected override void Dispose(bool disposing)
        {
            if (disposing) inflate.Dispose();
            base.Dispose(disposing);
        }
    }
}
