/*
 * Compresses and decompresses byte arrays and strings by calling compress2 and uncompress in the
 * native ZLIB1.DLL. Each family has thin overloads that fill in defaults and forward to one full
 * overload. That overload resets every output parameter, does the work inside a try block, and
 * turns any exception into a false return with the exception's Source and Message copied out.
 * Compression can append a 16-byte trailer holding the original length as NUL-padded decimal text,
 * and decompression with OriginalSize -1 reads that trailer back. The string methods map text to
 * bytes through code page 1252 and then reuse the byte-array routines.
 */
using System;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using Microsoft.VisualBasic;
using BrowseControl.comn;
namespace BrowseControl.cls
{
    /// <summary>
    /// All members are static and keep no fields, so separate calls share nothing but the native
    /// library.
    /// </summary>
    public class compDecomp
    {
        #region ZLIB constants
        /// <summary>
        /// These values are passed straight to compress2 as its level argument. The full compressor
        /// accepts only these four and replaces any other cast value with Z_BEST_COMPRESSION.
        /// </summary>
        public enum ZCompressLevels
        {
            Z_NO_COMPRESSION = 0,
            Z_BEST_SPEED = 1,
            Z_BEST_COMPRESSION = 9,
            Z_DEFAULT_COMPRESSION = -1
        }
        private const int Z_NULL = 0;                 // for initializing zalloc, zfree, opaque
        private const int Z_PARTIAL_FLUSH = 1;
        private const int Z_SYNC_FLUSH = 2;
        private const int Z_FULL_FLUSH = 3;
        private const int Z_FINISH = 4;
        /// <summary>
        /// These are the return codes of compress2 and uncompress; GetErrorDescription maps the
        /// same numbers to text.
        /// </summary>
        private const int Z_OK = 0;
        private const int Z_STREAM_END = 1;
        private const int Z_NEED_DICT = 2;
        private const int Z_ERRNO = (-1);
        private const int Z_STREAM_ERROR = (-2);
        private const int Z_DATA_ERROR = (-3);
        private const int Z_MEM_ERROR = (-4);
        private const int Z_BUF_ERROR = (-5);
        private const int Z_VERSION_ERROR = (-6);
        private const int Z_PROCESSING_ERROR = 99;

        // compression strategy

        private const int Z_FILTERED = 1;
        private const int Z_HUFFMAN_ONLY = 2;
        private const int Z_DEFAULT_STRATEGY = 0;

        // Possible values of the data_type field

        private const int Z_BINARY = 0;
        private const int Z_ASCII = 1;
        private const int Z_UNKNOWN = 2;

        // The deflate compression method (the only one supported in this version)
        private const int Z_DEFLATED = 8;
        #endregion
        #region API calls to ZLIB1.DLL
        /// <summary>
        /// Each import receives the first element of an array by ref, so the marshaller passes that
        /// element's address and the native code works across the whole array from there. DestLen
        /// goes in as the output capacity and comes back as the number of bytes actually written.
        /// </summary>
        [DllImport("ZLIB1.DLL")]
        private static extern int compress2(ref byte DestinationArray, ref Int32 DestLen, ref byte SourceArray, Int32 SourceLen, int CompressionLevel);
        /// <summary>
        /// uncompress needs an output capacity at least as large as the decompressed data before it
        /// is called, which is why the decompressor must know the original size up front.
        /// </summary>
        [DllImport("ZLIB1.DLL")]
        private static extern int uncompress(ref byte DestinationArray, ref Int32 DestLen, ref byte SourceArray, Int32 SourceLen);
        #endregion
        #region API calls to ZLIB1.DLL for compressing ByteArrays
        /// <summary>
        /// Wrapper for Compress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToCompress">Input Byte Array to compress</param>
        /// <param name="Return_Array">Return value, compressed byte array</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        /// </returns>
        public static bool ZCompressByteArray(ref byte[] ArrayToCompress, ref byte[] Return_Array, ZCompressLevels CompressionLevel, bool TagOriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc)
        {
            // A throwaway description is supplied, so callers of this overload get only the error
            // number and source.
            string Return_ErrorDesc = "";
            return (ZCompressByteArray(ref ArrayToCompress, ref Return_Array, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Compress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToCompress">Input Byte Array to compress</param>
        /// <param name="Return_Array">Return value, compressed byte array</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        /// </returns>
        public static bool ZCompressByteArray(ref byte[] ArrayToCompress, ref byte[] Return_Array, ZCompressLevels CompressionLevel, bool TagOriginalSize, ref int Return_ErrorNum)
        {
            // Source and description are discarded in locals; only the error number reaches the
            // caller.
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressByteArray(ref ArrayToCompress, ref Return_Array, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Compress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToCompress">Input Byte Array to compress</param>
        /// <param name="Return_Array">Return value, compressed byte array</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// </returns>
        public static bool ZCompressByteArray(ref byte[] ArrayToCompress, ref byte[] Return_Array, ZCompressLevels CompressionLevel, bool TagOriginalSize)
        {
            // All error details are kept in locals and dropped, so the caller learns only success
            // or failure.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressByteArray(ref ArrayToCompress, ref Return_Array, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Compress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToCompress">Input Byte Array to compress</param>
        /// <param name="Return_Array">Return value, compressed byte array</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// </returns>
        public static bool ZCompressByteArray(ref byte[] ArrayToCompress, ref byte[] Return_Array, ZCompressLevels CompressionLevel)
        {
            // TagOriginalSize defaults to true, so output from this overload carries the 16-byte
            // trailer and can be decompressed without passing a size.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressByteArray(ref ArrayToCompress, ref Return_Array, CompressionLevel, true, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Compress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToCompress">Input Byte Array to compress</param>
        /// <param name="Return_Array">Return value, compressed byte array</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// </returns>
        public static bool ZCompressByteArray(ref byte[] ArrayToCompress, ref byte[] Return_Array)
        {
            // Uses Z_BEST_COMPRESSION with the trailer, which pairs with the ZDecompressByteArray
            // overload that passes -1.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressByteArray(ref ArrayToCompress, ref Return_Array, ZCompressLevels.Z_BEST_COMPRESSION, true, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Compress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToCompress">Input Byte Array to compress</param>
        /// <param name="Return_Array">Return value, compressed byte array</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <param name="Return_ErrorDesc">String describing the returned error number</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        ///     Return_ErrorDesc by value
        /// </returns>
        public static bool ZCompressByteArray(ref byte[] ArrayToCompress, ref byte[] Return_Array, ZCompressLevels CompressionLevel, bool TagOriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc, ref string Return_ErrorDesc)
        {
            string strOriginalSize = null;
            int intUboundOriginal = 0;
            int intUboundNew = 0;
            Int32 lngSourceLength = 0;
            Int32 lngUBound = 0;
            int lngAryCtr = 0;
            // Everything runs inside this try, including a null input that makes GetUpperBound
            // throw, so any failure comes back as false rather than as an exception.
            try
            {
                // Outputs are cleared first so a caller never sees a stale array or message from
                // an earlier call, even on the early empty-input return.
                Return_Array = null;
                Return_ErrorNum = 0;
                Return_ErrorSrc = "";
                Return_ErrorDesc = "";

                // A level outside the four named values, such as 5 cast to the enum, falls back to
                // Z_BEST_COMPRESSION instead of reaching zlib.
                if (CompressionLevel != ZCompressLevels.Z_BEST_COMPRESSION & CompressionLevel != ZCompressLevels.Z_BEST_SPEED & CompressionLevel != ZCompressLevels.Z_DEFAULT_COMPRESSION & CompressionLevel != ZCompressLevels.Z_NO_COMPRESSION)
                {
                    CompressionLevel = ZCompressLevels.Z_BEST_COMPRESSION;
                }
                //--get the upper bound of the array to be compressed
                lngSourceLength = ArrayToCompress.GetUpperBound(0) + 1;
                //--if there is no input then nothing is needed to be done
                if (lngSourceLength == 0)
                {
                    // An empty array, for which GetUpperBound returns -1, counts as success. It
                    // leaves Return_Array null rather than empty, and no trailer is written.
                    return true;
                }
                //--compress the array
                lngUBound = System.Convert.ToInt32(lngSourceLength + (lngSourceLength * 0.001 + 15));
                // The capacity is the input length plus 0.1 percent plus 15 bytes, leaving room
                // for data that does not shrink. For 1000 input bytes that gives 1000 + 1 + 15 =
                // 1016, and the array is allocated one byte larger than that.
                Return_Array = new byte[lngUBound + 1];
                // On success compress2 overwrites lngUBound with the compressed length. Every
                // later step uses that value as the end of the real data; the bytes beyond it are
                // unused capacity.
                Return_ErrorNum = compress2(ref Return_Array[0], ref lngUBound, ref ArrayToCompress[0], lngSourceLength, (int)CompressionLevel);
                if (Return_ErrorNum != Z_OK)
                {
                    // Any non-zero zlib code becomes an exception whose message is the matching
                    // text, which the catch below copies into Return_ErrorDesc.
                    throw new Exception(GetErrorDescription(Return_ErrorNum));
                }
                // Without a trailer the array is trimmed to exactly the compressed length. Nothing
                // in it records the original length, so decompressing it requires passing
                // OriginalSize.
                if (!TagOriginalSize)
                {
                    //--we do not want to tag the compressed array to signal that we have used this routine to compress -and- we do not care about the original size so resize the array and leave
                    System.Array.Resize(ref Return_Array, lngUBound);
                }
                else
                {
                    //--if the size (in bytes) of the original array is over the maximum 2147483647 then the array can not be compressed -and- the Mid and Len functions will throw errors which we do not want.
                    //--In this case we will leave the array uncompressed and Exit Function... we must also need to resize the ArrayToCompress to reflect no compression.
                    if (lngSourceLength > int.MaxValue)
                    {
                        System.Array.Resize(ref Return_Array, lngUBound);
                        return false;
                    }
                    //--we need to tag the compressed array to signal that we have used this routine to compress
                    //--we are putting the Original Size of the array (in bytes) as the first 16 bytes of the output array
                    strOriginalSize = System.Convert.ToString(lngSourceLength);
                    // The digits are padded with NULs to 11 characters. An int has at most 10
                    // digits, so at least one NUL always follows them, and the decompressor relies
                    // on that NUL to find where the number ends.
                    strOriginalSize = strOriginalSize + new string(System.Convert.ToChar("\0"), 11 - strOriginalSize.Length);
                    // Five leading NULs form the marker that the decompressor checks. For a
                    // 1000-byte input the trailer is 5 NULs, then "1000", then 7 NULs, 16
                    // characters in all.
                    strOriginalSize = (new string(System.Convert.ToChar("\0"), 5)) + strOriginalSize;
                    //--resize the Return_Array to place the Original Size in 
                    System.Array.Resize(ref Return_Array, lngUBound + 15 + 1);
                    //--add the original size of this array to the result array
                    intUboundNew = lngUBound + 15;
                    // The trailer is written after the compressed data, not at the front. Indices
                    // lngUBound through lngUBound + 15 each receive one character, so a 500-byte
                    // compressed result grows to 516 bytes.
                    intUboundOriginal = lngUBound;
                    for (; intUboundOriginal <= intUboundNew; intUboundOriginal++)
                    {
                        lngAryCtr++;
                        // lngAryCtr is incremented before use, so it walks the trailer string from
                        // index 0 to 15 in step with the array index. Every character is a NUL or
                        // an ASCII digit and fits in one byte.
                        Return_Array[intUboundOriginal] = System.Convert.ToByte(strOriginalSize[lngAryCtr - 1]);
                    }
                }
                // This return is reached for both the trimmed result and the tagged result.
                return true;
            }
            catch (Exception ex)
            {
                // Any failure, from zlib or elsewhere, ends here. Return_Array may still hold the
                // buffer allocated before the throw, so only the false return tells the caller it
                // must not be used.
                Return_ErrorNum = (Return_ErrorNum != Z_OK) ? Return_ErrorNum : 0;
                Return_ErrorSrc = ex.Source;
                Return_ErrorDesc = ex.Message;
                return false;
            }
            finally
            {
            }
        }
        #endregion
        #region API calls to ZLIB1.DLL for decompressing ByteArrays
        /// <summary>
        /// Wrapper for Decompress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToDecompress">Input Byte Array to Decompress</param>
        /// <param name="Return_Array">Return value, decompressed byte array</param>
        /// <param name="OriginalSize">Size of Original passed in array.
        /// If -1, I will retrieve the Original Size from the Compressed array
        /// Otherwise, I will accept this value as the size of the original array (only if previously told I needed to tag the size of the array in the output array)
        /// </param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        /// </returns>
        public static bool ZDecompressByteArray(ref byte[] ArrayToDecompress, ref byte[] Return_Array, int OriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc)
        {
            // The description is discarded; the error number and source still reach the caller.
            string Return_ErrorDesc = "";
            return (ZDecompressByteArray(ref ArrayToDecompress, ref Return_Array, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Decompress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToDecompress">Input Byte Array to Decompress</param>
        /// <param name="Return_Array">Return value, decompressed byte array</param>
        /// <param name="OriginalSize">Size of Original passed in array.
        /// If -1, I will retrieve the Original Size from the Compressed array
        /// Otherwise, I will accept this value as the size of the original array (only if previously told I needed to tag the size of the array in the output array)
        /// </param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        /// </returns>
        public static bool ZDecompressByteArray(ref byte[] ArrayToDecompress, ref byte[] Return_Array, int OriginalSize, ref int Return_ErrorNum)
        {
            // Source and description stay in locals; only the error number is passed back.
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZDecompressByteArray(ref ArrayToDecompress, ref Return_Array, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Decompress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToDecompress">Input Byte Array to Decompress</param>
        /// <param name="Return_Array">Return value, decompressed byte array</param>
        /// <param name="OriginalSize">Size of Original passed in array.
        /// If -1, I will retrieve the Original Size from the Compressed array
        /// Otherwise, I will accept this value as the size of the original array (only if previously told I needed to tag the size of the array in the output array)
        /// </param>
        public static bool ZDecompressByteArray(ref byte[] ArrayToDecompress, ref byte[] Return_Array, int OriginalSize)
        {
            // OriginalSize is forwarded unchanged, so -1 still means the size is read from the
            // trailer.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZDecompressByteArray(ref ArrayToDecompress, ref Return_Array, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Decompress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToDecompress">Input Byte Array to Decompress</param>
        /// <param name="Return_Array">Return value, decompressed byte array</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// </returns>
        public static bool ZDecompressByteArray(ref byte[] ArrayToDecompress, ref byte[] Return_Array)
        {
            // Passes -1, so the input must end with the trailer written by a tagged compression or
            // the call returns false.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZDecompressByteArray(ref ArrayToDecompress, ref Return_Array, -1, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for Decompress, specifying all of the parameters
        /// </summary>
        /// <param name="ArrayToDecompress">Input Byte Array to Decompress</param>
        /// <param name="Return_Array">Return value, decompressed byte array</param>
        /// <param name="OriginalSize">
        /// If -1, I will retrieve the Original Size from the Compressed array
        /// Otherwise, I will accept this value as the size of the original array (only if previously told I needed to tag the size of the array in the output array)
        /// </param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <param name="Return_ErrorDesc">String describing the returned error number</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        ///     Return_ErrorDesc by value
        /// </returns>
        public static bool ZDecompressByteArray(ref byte[] ArrayToDecompress, ref byte[] Return_Array, int OriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc, ref string Return_ErrorDesc)
        {
            string strOriginalSize = null;
            string strLastFewChars = null;
            Int32 lngSourceLength = 0;
            int lngOriginalSize = 0;
            int intUboundNew = 0;
            byte[] btaCompressed = ArrayToDecompress;
            try
            {
                // Outputs are reset first, so the early empty-input return leaves Return_Array
                // null.
                Return_Array = null;
                Return_ErrorNum = 0;
                Return_ErrorSrc = "";
                Return_ErrorDesc = "";
                //--get the upper bound of the array to be decompressed
                lngSourceLength = ArrayToDecompress.GetUpperBound(0) + 1;
                //--if there is no input then nothing is needed to be done
                if (lngSourceLength == 0)
                {
                    // Zero-length input succeeds with no output. A null array instead throws
                    // inside GetUpperBound and comes back as false.
                    return true;
                }
                //--check if we have an original size
                if (OriginalSize != -1)
                {
                    // A caller-supplied size is trusted as both the output array length and the
                    // capacity given to uncompress. The whole input array is then handed over as
                    // compressed data.
                    lngOriginalSize = OriginalSize;
                }
                else
                {
                    // The last 16 bytes are read as characters, one per byte. Input shorter than
                    // 16 bytes makes the start index negative, the indexing throws, and the method
                    // returns false.
                    intUboundNew = lngSourceLength;
                    intUboundNew = intUboundNew - 16;
                    for (; intUboundNew < lngSourceLength; intUboundNew++)
                    {
                        strOriginalSize = strOriginalSize + ((char)System.Convert.ToInt32(ArrayToDecompress[intUboundNew]));
                    }
                    //--It does not appear (at least at first glance) that this compressed array was compressed with us.  Possibly the array was compressed but the original size was not tagged in the output array
                    if (strOriginalSize.Substring(0, 5) != new string(System.Convert.ToChar("\0"), 5))
                    {
                        // Untagged or damaged data is rejected here when the five leading NUL
                        // markers are missing.
                        throw new Exception("Compressed file appears to be invalid or corrupted");
                    }
                    // Length - (Length - 5) is simply 5, so this keeps the 11 characters after the
                    // markers: the digits followed by their NUL padding.
                    strLastFewChars = strOriginalSize.Substring(strOriginalSize.Length - (strOriginalSize.Length - 5));
                    // Cuts the text at the first NUL, so "1000" plus seven NULs becomes "1000". If
                    // no NUL were present, IndexOf would give -1 and Substring would throw, ending
                    // in a false return.
                    strLastFewChars = strLastFewChars.Substring(0, strLastFewChars.IndexOf('\0', 0) + 1 - 1);
                    // IsNumeric rejects empty or non-numeric text before conversion, so such a
                    // trailer gives the same invalid-data message instead of a format exception.
                    if (!System.Convert.ToBoolean(Information.IsNumeric(strLastFewChars)))
                    {
                        throw new Exception("Compressed file appears to be invalid or corrupted");
                    }
                    // This value sizes the output array, so a tagged input decompresses to exactly
                    // the length recorded at compression time.
                    lngOriginalSize = System.Convert.ToInt32(strLastFewChars);
                    //--resize the array for decompression
                    System.Array.Resize(ref btaCompressed, lngSourceLength - 17 + 1);
                    // The resize just above made a local copy holding the first length - 16 bytes.
                    // The caller's array keeps its trailer, and only the compressed bytes go to
                    // uncompress.
                    lngSourceLength = lngSourceLength - 16;
                }
                //--decompress the array
                Return_Array = new byte[lngOriginalSize];
                // uncompress writes at most lngOriginalSize bytes, and a size smaller than the
                // real data makes zlib report a buffer error. A larger size leaves the unused tail
                // of Return_Array as zero bytes, since the array is not trimmed afterwards. A size
                // of 0 makes indexing Return_Array[0] throw.
                Return_ErrorNum = uncompress(ref Return_Array[0], ref lngOriginalSize, ref btaCompressed[0], lngSourceLength);
                if (Return_ErrorNum != Z_OK)
                {
                    // As in the compressor, a non-zero zlib code is turned into an exception
                    // carrying the matching description.
                    throw new Exception(GetErrorDescription(Return_ErrorNum));
                }
                return true;
            }
            catch (Exception ex)
            {
                // Return_Array may hold an allocated but unfilled buffer when this path runs, so
                // only the boolean result says whether it is usable.
                Return_ErrorNum = (Return_ErrorNum != Z_OK) ? Return_ErrorNum : 0;
                Return_ErrorSrc = ex.Source;
                Return_ErrorDesc = ex.Message;
                return false;
            }
            finally
            {
            }
        }
        #endregion
        #region Common
        /// <summary>
        /// Returns a description for a specific Zlib error number
        /// </summary>
        /// <param name="lngErrorCode">Error number to retrieve description for</param>
        /// <returns>Description of error number</returns>
        public static string GetErrorDescription(long lngErrorCode)
        {
            try
            {
                // The chain follows the Z_ constants above. Code 0 gives an empty string, and any
                // code not listed, positive or negative, gets the generic unknown-error text. The
                // long parameter accepts the int codes from the imports without a cast.
                if (lngErrorCode == 0L)
                {
                    return "";
                }
                else if (lngErrorCode == 1L)
                {
                    return "Data stream reached the end of the stream";
                }
                else if (lngErrorCode == 2L)
                {
                    return "A preset dictionary is needed";
                }
                else if (lngErrorCode == -1L)
                {
                    return "A file system error has occured";

                }
                else if (lngErrorCode == -2L)
                {
                    return "A function parameter is invalid *OR* The stream state was inconsistent";
                }
                else if (lngErrorCode == -3L)
                {
                    return "Input data was corrupted";
                }
                else if (lngErrorCode == -4L)
                {
                    return "Not enough memory";
                }
                else if (lngErrorCode == -5L)
                {
                    return "Not enough room in the output m_buffer";
                }
                else if (lngErrorCode == -6L)
                {
                    return "The zlib library version is incompatible with the version assumed by the caller";
                }
                else if (lngErrorCode == 99L)
                {
                    return "A processing error occured";
                }
                else
                {
                    return "An unknown error occured";
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            finally
            {
            }
        }
        #endregion
        #region Strings

        #region API calls to ZLIB1.DLL for compressing Strings
        /// <summary>
        /// Wrapper for CompressByteArray, specifying all of the parameters
        /// </summary>
        /// <param name="StringToCompress">String to Compress</param>
        /// <param name="Return_String">Return value, compressed string</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        /// </returns>
        public static bool ZCompressString(string StringToCompress, ref string Return_String, ZCompressLevels CompressionLevel, bool TagOriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc)
        {
            // The description is dropped here; the error number and source are still returned.
            string Return_ErrorDesc = "";
            return (ZCompressString(StringToCompress, ref Return_String, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for CompressByteArray, specifying all of the parameters
        /// </summary>
        /// <param name="StringToCompress">String to Compress</param>
        /// <param name="Return_String">Return value, compressed string</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        /// </returns>
        public static bool ZCompressString(string StringToCompress, ref string Return_String, ZCompressLevels CompressionLevel, bool TagOriginalSize, ref int Return_ErrorNum)
        {
            // Only the error number reaches the caller; source and description stay in locals.
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressString(StringToCompress, ref Return_String, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for CompressByteArray, specifying all of the parameters
        /// </summary>
        /// <param name="StringToCompress">String to Compress</param>
        /// <param name="Return_String">Return value, compressed string</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        public static bool ZCompressString(string StringToCompress, ref string Return_String, ZCompressLevels CompressionLevel, bool TagOriginalSize)
        {
            // All error details are discarded, leaving just the boolean result.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressString(StringToCompress, ref Return_String, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for CompressByteArray, specifying all of the parameters
        /// </summary>
        /// <param name="StringToCompress">String to Compress</param>
        /// <param name="Return_String">Return value, compressed string</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        public static bool ZCompressString(string StringToCompress, ref string Return_String, ZCompressLevels CompressionLevel)
        {
            // Tagging defaults to true, so the result can be passed to the ZDecompressString
            // overloads that read the size from the trailer.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressString(StringToCompress, ref Return_String, CompressionLevel, true, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for CompressByteArray, specifying all of the parameters
        /// </summary>
        /// <param name="StringToCompress">String to Compress</param>
        /// <param name="Return_String">Return value, compressed string</param>
        public static bool ZCompressString(string StringToCompress, ref string Return_String)
        {
            // Uses Z_BEST_COMPRESSION with the trailer, the counterpart of the ZDecompressString
            // overload that passes -1.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZCompressString(StringToCompress, ref Return_String, ZCompressLevels.Z_BEST_COMPRESSION, true, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }

        /// <summary>
        /// Wrapper for CompressByteArray, specifying all of the parameters
        /// </summary>
        /// <param name="StringToCompress">String to Compress</param>
        /// <param name="Return_String">Return value, compressed string</param>
        /// <param name="CompressionLevel">Z_BEST_COMPRESSION for maximum compression, Z_BEST_SPEED for best speed</param>
        /// <param name="TagOriginalSize">True I will include the original size of the array (buffer) in the output array (adds 16 bytes), false I will not</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <param name="Return_ErrorDesc">String describing the returned error number</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        ///     Return_ErrorDesc by value
        /// </returns>
        public static bool ZCompressString(string StringToCompress, ref string Return_String, ZCompressLevels CompressionLevel, bool TagOriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc, ref string Return_ErrorDesc)
        {
            // This holds the byte-array result, so the output string is built only when
            // compression succeeded.
            bool Return_Value = false;
            try
            {
                byte[] btaStringToCompress = null;
                byte[] btaReturn_Array = null;
                Return_String = "";
                Return_ErrorNum = 0;
                Return_ErrorSrc = "";
                Return_ErrorDesc = "";
                // Only the empty string short-circuits, returning true with Return_String empty. A
                // null string does not compare equal here and later fails inside GetBytes, which
                // the catch turns into false.
                if (String.Compare(StringToCompress, "", false) == 0)
                {
                    return true;
                }
                //--get the byte array from the input string
                GetByteArrayFromString(ref StringToCompress, ref btaStringToCompress);
                //--call the function to compress the byte array
                Return_Value = ZCompressByteArray(ref btaStringToCompress, ref btaReturn_Array, CompressionLevel, TagOriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc);
                //--we are done, create the result string
                if (Return_Value == true)
                {
                    // The compressed bytes, trailer included, are mapped back to characters one
                    // per byte. The string's length therefore equals the compressed byte count,
                    // and its content is binary rather than readable text.
                    GetStringFromByteArray(ref btaReturn_Array, ref Return_String);
                }
                // A false result from the byte-array routine passes through unchanged, with its
                // error fields already filled in by that routine.
                return Return_Value;
            }
            catch (Exception e)
            {
                // Only exceptions raised in this method itself are logged. Failures inside
                // ZCompressByteArray are caught there and come back as false without logging.
                clsLogToFile.WriteFile(e.Message, clsLogToFile.LOGTYPE.bcLogError, true);
                Return_ErrorNum = 0;
                Return_ErrorSrc = e.Source;
                Return_ErrorDesc = e.Message;
                return false;
            }
            finally
            {
            }
        }
        /// <summary>
        /// Converts a Byte Array into a String
        /// </summary>
        /// <param name="ArrayToConvert">Byte Array to Convert</param>
        /// <param name="Return_Value">Return value, our string</param>
        public static void GetStringFromByteArray(ref byte[] ArrayToConvert, ref string Return_Value)
        {
            // Code page 1252 encodes every character as a single byte, pairing this method with
            // GetByteArrayFromString so that compressed bytes can travel as a string. A null array
            // throws here.
            Return_Value = System.Text.Encoding.GetEncoding(1252).GetString(ArrayToConvert);
        }
        #endregion
        #region API calls to ZLIB1.DLL for decompressing Strings
        /// <summary>
        /// Wrapper for ZDecompressString, specifying all of the parameters
        /// </summary>
        /// <param name="StringToDecompress">String to Decompress</param>
        /// <param name="Return_String">Return value, decompressed string</param>
        /// <param name="OriginalSize">Size of Original Array, or -1 to read it from the passed in string</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        /// </returns>
        public static bool ZDecompressString(string StringToDecompress, ref string Return_String, int OriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc)
        {
            // The description is discarded; the error number and source are still returned.
            string Return_ErrorDesc = "";
            return (ZDecompressString(StringToDecompress, ref Return_String, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for ZDecompressString, specifying all of the parameters
        /// </summary>
        /// <param name="StringToDecompress">String to Decompress</param>
        /// <param name="Return_String">Return value, decompressed string</param>
        /// <param name="OriginalSize">Size of Original Array, or -1 to read it from the passed in string</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        /// </returns>
        public static bool ZDecompressString(string StringToDecompress, ref string Return_String, int OriginalSize, ref int Return_ErrorNum)
        {
            // Only the error number is passed back to the caller.
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZDecompressString(StringToDecompress, ref Return_String, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for ZDecompressString, specifying all of the parameters
        /// </summary>
        /// <param name="StringToDecompress">String to Decompress</param>
        /// <param name="Return_String">Return value, decompressed string</param>
        /// <param name="OriginalSize">Size of Original Array, or -1 to read it from the passed in string</param>
        public static bool ZDecompressString(string StringToDecompress, ref string Return_String, int OriginalSize)
        {
            // OriginalSize is forwarded as given, while all error details are dropped.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZDecompressString(StringToDecompress, ref Return_String, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }
        /// <summary>
        /// Wrapper for ZDecompressString, specifying all of the parameters
        /// </summary>
        /// <param name="StringToDecompress">String to Decompress</param>
        /// <param name="Return_String">Return value, decompressed string</param>
        public static bool ZDecompressString(string StringToDecompress, ref string Return_String)
        {
            // Passes -1, so the string must end with the 16 trailer characters written by a tagged
            // ZCompressString.
            int Return_ErrorNum = 0;
            string Return_ErrorSrc = "";
            string Return_ErrorDesc = "";
            return (ZDecompressString(StringToDecompress, ref Return_String, -1, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc));
        }

        /// <summary>
        /// Wrapper for ZDecompressString, specifying all of the parameters
        /// </summary>
        /// <param name="StringToDecompress">String to Decompress</param>
        /// <param name="Return_String">Return value, decompressed string</param>
        /// <param name="OriginalSize">Size of Original Array, or -1 to read it from the passed in string</param>
        /// <param name="Return_ErrorNum">Populated with the Zlib error number should one occur</param>
        /// <param name="Return_ErrorSrc">Source of the error, should one occur</param>
        /// <param name="Return_ErrorDesc">String describing the returned error number</param>
        /// <returns>TRUE of success, FALSE for an error.  
        /// If there is an error, I will populate: 
        ///     Return_ErrorNum by value
        ///     Return_ErrorSrc by value
        ///     Return_ErrorDesc by value
        /// </returns>
        public static bool ZDecompressString(string StringToDecompress, ref string Return_String, int OriginalSize, ref int Return_ErrorNum, ref string Return_ErrorSrc, ref string Return_ErrorDesc)
        {
            bool Return_Value = false;
            try
            {
                // The thread culture is switched to g_cENGLISHCULTURE for the whole call, so the
                // trailer parsing in ZDecompressByteArray runs under it. Every exit path below
                // sets the culture to g_cLOCALCULTURE, not to whatever culture the thread had on
                // entry.
                Thread.CurrentThread.CurrentCulture = BrowseControl.comn.config.g_cENGLISHCULTURE;
                byte[] btaReturn_Array = null;
                byte[] btaStringToDecompress = null;
                Return_String = "";
                Return_ErrorNum = 0;
                Return_ErrorSrc = "";
                Return_ErrorDesc = "";
                // An empty string is a successful no-op. The culture still has to be reset before
                // this early return.
                if (String.Compare(StringToDecompress, "", false) == 0)
                {
                    Return_Value = true;
                    Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
                    return Return_Value;
                }
                //--get the byte array from the input string
                GetByteArrayFromString(ref StringToDecompress, ref btaStringToDecompress);
                //--call the function to Decompress the byte array
                Return_Value = ZDecompressByteArray(ref btaStringToDecompress, ref btaReturn_Array, OriginalSize, ref Return_ErrorNum, ref Return_ErrorSrc, ref Return_ErrorDesc);
                if (Return_Value == true)
                {
                    // The decompressed bytes become text through code page 1252. The original
                    // string comes back only if it was compressed through the same encoding, as
                    // ZCompressString does.
                    GetStringFromByteArray(ref btaReturn_Array, ref Return_String);
                }
                // The culture is reset on the normal path too, whether decompression succeeded or
                // returned false.
                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
                return Return_Value;
            }
            catch (Exception e)
            {
                // Logging and the culture reset happen here as well, so an exception thrown in
                // this method still leaves the thread on g_cLOCALCULTURE.
                clsLogToFile.WriteFile(e.Message, clsLogToFile.LOGTYPE.bcLogError, true);
                Thread.CurrentThread.CurrentCulture = config.g_cLOCALCULTURE;
                Return_ErrorNum = 0;
                Return_ErrorSrc = e.Source;
                Return_ErrorDesc = e.Message;
                return false;
            }
            finally
            {
            }
        }
        /// <summary>
        /// Converts a String to a Byte Array
        /// </summary>
        /// <param name="StringToConvert">String to Convert</param>
        /// <param name="Return_Value">Return value, our byte array</param>
        public static void GetByteArrayFromString(ref string StringToConvert, ref byte[] Return_Value)
        {
            // This is the inverse of GetStringFromByteArray: one byte per character, so the byte
            // count equals the string length. Input should hold only characters that code page
            // 1252 covers, since each one must fit in a single byte.
            Return_Value = System.Text.Encoding.GetEncoding(1252).GetBytes(StringToConvert);
        }
        #endregion
        #endregion
    }
}
