using System.Diagnostics.CodeAnalysis;

namespace LZ4
{
    /// <summary>
    /// Specifies the stream mode.
    /// </summary>
    public enum LZ4StreamMode
    {
        /// <summary>
        /// The stream is compressed.
        /// </summary>
        Compress = 0,
        /// <summary>
        /// The stream is decompressed.
        /// </summary>
        Decompress = 1
    }

    /// <summary>
    /// Specifies the stream flags.
    /// </summary>
    [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue", Justification = "I find Default value to be more meaning than None")]
    [SuppressMessage("Microsoft.Design", "CA1008:EnumsShouldHaveZeroValue")]
    [System.Flags]
    public enum LZ4StreamFlags
    {
	    /// <summary>
	    /// No custom flags.
	    /// </summary>
	    None = 0,

        /// <summary>
        /// Used in <see cref="LZ4Stream.Read(byte[], int, int)"/> only.
        /// </summary>
        InteractiveRead = 1,

        /// <summary>
        /// Used in <see cref="LZ4Stream.Write(byte[], int, int)"/> only.
        /// </summary>
        /// <remarks>
        /// Should the stream be using high compression mode?
        /// </remarks>
        HighCompression = 2,

        /// <summary>
        /// Used in <see cref="LZ4Stream.Close"/> only.
        /// </summary>
        /// <remarks>
        /// Should the underlying stream be kept open?
        /// </remarks>
        IsolateInnerStream = 4,

        /// <summary>
        /// No custom flags.
        /// </summary>
        Default = None,
    }
}    
