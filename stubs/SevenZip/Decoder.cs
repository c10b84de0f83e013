// Stand-in for the LZMA SDK's decoder (SevenZip.Compression.LZMA.Decoder): the raw LZMA
// decoding is handed on to SharpCompress's LZMA decoder.
using System.IO;

namespace SevenZip
{
    /// <summary>Receives the decoder's progress (bytes read, bytes written).</summary>
    public interface ICodeProgress
    {
        void SetProgress(long inSize, long outSize);
    }
}

namespace SevenZip.Compression.LZMA
{
    public class Decoder
    {
        private readonly SharpCompress.Compressors.LZMA.Decoder mInner = new SharpCompress.Compressors.LZMA.Decoder();

        /// <summary>Takes the 5 property bytes of an .lzma header (lc/lp/pb and dictionary size).</summary>
        public void SetDecoderProperties(byte[] properties)
        {
            mInner.SetDecoderProperties(properties);
        }

        /// <summary>Decodes inSize compressed bytes from inStream into outSize bytes on outStream.</summary>
        public void Code(Stream inStream, Stream outStream, long inSize, long outSize, ICodeProgress progress)
        {
            mInner.Code(inStream, outStream, inSize, outSize, progress == null ? null : new Progress(progress));
        }

        private sealed class Progress : SharpCompress.Compressors.LZMA.ICodeProgress
        {
            private readonly ICodeProgress mTarget;

            public Progress(ICodeProgress target) { mTarget = target; }

            public void SetProgress(long inSize, long outSize) { mTarget.SetProgress(inSize, outSize); }
        }
    }
}
