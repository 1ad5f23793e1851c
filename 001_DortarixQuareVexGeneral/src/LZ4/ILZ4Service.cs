/*
 * Internal codec contract: a name, two encoders and one decoder, each reading an input array slice
 * and writing an output slice, returning an int.
 */
namespace LZ4
{
    internal interface ILZ4Service
    {
        string CodecName { get; }

        int Encode(byte[] input, int inputOffset, int inputLength, byte[] output, int outputOffset, int outputLength);
        int EncodeHC(byte[] input, int inputOffset, int inputLength, byte[] output, int outputOffset, int outputLength);

        int Decode(byte[] input, int inputOffset, int inputLength, byte[] output, int outputOffset, int outputLength, bool knownOutputLength);
    }
}
