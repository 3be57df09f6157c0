// Stand-in for BlowfishNET.JavaInterop (BlowfishStream, BlowfishStreamMode): hands on to BouncyCastle's
// Blowfish engine in CBC mode with PKCS7 padding; WRITE puts a random 8-byte IV ahead of the
// ciphertext, READ takes it back from there.
using System;
using System.IO;
using Org.BouncyCastle.Crypto.Engines;
using Org.BouncyCastle.Crypto.IO;
using Org.BouncyCastle.Crypto.Modes;
using Org.BouncyCastle.Crypto.Paddings;
using Org.BouncyCastle.Crypto.Parameters;
using Org.BouncyCastle.Security;

namespace BlowfishNET.JavaInterop
{
    public enum BlowfishStreamMode { READ, WRITE }

    public class BlowfishStream : Stream
    {
        private readonly CipherStream inner;
        private readonly bool writing;

        private BlowfishStream(CipherStream inner, bool writing)
        {
            this.inner = inner;
            this.writing = writing;
        }

        public static BlowfishStream Create(Stream stream, BlowfishStreamMode mode, byte[] key, int offset, int count)
        {
            bool writing = mode == BlowfishStreamMode.WRITE;
            byte[] iv = new byte[8];
            if (writing)
            {
                new SecureRandom().NextBytes(iv);
                stream.Write(iv, 0, iv.Length);
            }
            else
            {
                for (int got = 0, n; got < iv.Length; got += n)
                    if ((n = stream.Read(iv, got, iv.Length - got)) <= 0)
                        throw new IOException("Blowfish data too short.");
            }
            var cipher = new PaddedBufferedBlockCipher(new CbcBlockCipher(new BlowfishEngine()), new Pkcs7Padding());
            cipher.Init(writing, new ParametersWithIV(new KeyParameter(key, offset, count), iv));
            return new BlowfishStream(writing ? new CipherStream(stream, null, cipher) : new CipherStream(stream, cipher, null), writing);
        }

        public override int Read(byte[] buffer, int offset, int count) { return inner.Read(buffer, offset, count); }
        public override void Write(byte[] buffer, int offset, int count) { inner.Write(buffer, offset, count); }
        public override void Close() { inner.Close(); base.Close(); }

        public override bool CanRead { get { return !writing; } }
        public override bool CanWrite { get { return writing; } }
        public override bool CanSeek { get { return false; } }
        public override long Length { get { throw new NotSupportedException(); } }
        public override long Position { get { throw new NotSupportedException(); } set { throw new NotSupportedException(); } }
        public override void Flush() { }
        public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
        public override void SetLength(long value) { throw new NotSupportedException(); }
    }
}
