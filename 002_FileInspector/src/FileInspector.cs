/*
 * Identifies a file's format from its leading bytes and reports an extension, a type label, a MIME
 * string and a program id. It can also cut an embedding prefix off a file on disk. InspectFile
 * reads up to the first 4096 characters, trims a recognised embedding prefix from that text, and
 * runs a first-match chain of signature tests in which order decides overlapping cases. Files
 * carrying the signature handled by the OLE property readers go through DSOFile, then DocProps,
 * then a wider text scan, and fall into a second signature chain if all three fail. Each call
 * writes its result both into the returned FileInfo and into four instance fields read by the
 * properties, so every call replaces what the previous one left.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using DocProps;
using DSOFile;

namespace FileInspector
{
    /// <summary>
    /// Instances keep state: the four private fields hold the outcome of the latest InspectFile
    /// call. Two inspections running at once on one instance would overwrite each other's fields,
    /// and the properties would then mix results from both.
    /// </summary>
    public class FileInspector
    {
        /// <summary>
        /// Value type returned by InspectFile. InspectFile starts it with empty strings, TypeName
        /// "Unknown" and Embedded false. Only the matched branch overwrites fields, so any field a
        /// branch leaves alone keeps that start value; most branches, for example, never touch
        /// ProgramId.
        /// </summary>
        public struct FileInfo
        {
            /// <summary>
            /// Letter case varies by branch. Most values are upper case, such as "TIF" or "DOCX",
            /// but "mp3", "ico", "html", "gz", "exe" and several others are lower case, so compare
            /// it without regard to case. An empty value means no format was settled.
            /// </summary>
            public string Extension;
            /// <summary>
            /// Empty for many formats. One branch stores two space-separated types in this single
            /// string, so it should not be parsed as exactly one type.
            /// </summary>
            public string MimeType;
            /// <summary>
            /// Only the MDI, DWF and DWG branches set a non-empty value; every other branch leaves
            /// it empty.
            /// </summary>
            public string ProgramId;
            public string TypeName;
            /// <summary>
            /// True when the first bytes carried one of the embedding prefixes that InspectFile
            /// trims before testing signatures.
            /// </summary>
            public bool Embedded;
        }

        #region  Internal Properties and Enumerations

        /// <summary>
        /// Not the same test as ProbableType == "Image". Several Image-category results such as
        /// MDI, DCX, EMF and PSP leave this false. The WPC document branch sets it true, and so
        /// does a PDF whose first 4096 characters lack both catalog markers.
        /// </summary>
        private bool isImage;
        private string fileExtension;
        /// <summary>
        /// Holds one of several kinds of value: a category label such as "Image", "Document" or
        /// "Zip File", or "Unknown" when nothing matched. It is "" for files under three bytes. On
        /// the DocProps path it holds whatever application name the summary information reports.
        /// </summary>
        private string FileType;
        /// <summary>
        /// Cleared again in the final no-match branch. An embedded file whose payload is not
        /// recognised therefore reports IsEmbeddedFile false, while the FileInfo returned for it
        /// still has Embedded true.
        /// </summary>
        private bool isEmbedded;

        /// <summary>
        /// Only resets the four result fields; the strings become null here, whereas the
        /// constructor sets them to empty strings. No file handle outlives an InspectFile or
        /// RemoveOleHeader call, so there is nothing else to release.
        /// </summary>
        public void Dispose()
        {
            isImage = false;
            fileExtension = null;
            FileType = null;
            isEmbedded = false;
        }

        /// <summary>
        /// Reflects only the most recent InspectFile call and is false before any call.
        /// </summary>
        public bool IsEmbeddedFile
        {
            get
            {
                return isEmbedded;
            }
        }

        public bool IsImageFile
        {
            get
            {
                return isImage;
            }
        }

        /// <summary>
        /// Extension from the last inspection, without a dot and mostly lower case; DWF and DWG are
        /// the two values stored upper case. Empty when nothing was settled or the file was under
        /// three bytes.
        /// </summary>
        public string ProbableExtension
        {
            get
            {
                return fileExtension;
            }
        }

        /// <summary>
        /// Returns the FileType field, so after the DocProps path this is an application name
        /// rather than one of the fixed category labels.
        /// </summary>
        public string ProbableType
        {
            get
            {
                return FileType;
            }
        }
        #endregion

        #region  Core Functions

        /// <summary>
        /// Rewrites the file at filepath without its embedding prefix, keeping a temporary backup
        /// until the rewrite succeeds. The whole file is read into memory, the original is deleted,
        /// and the bytes from the computed offset onward are written to a new file at the same
        /// path. On failure the catch block restores the original from the backup and throws a
        /// wrapped exception.
        /// </summary>
        public void RemoveOleHeader(string filepath, string FileType)
        {
            int headerType = 0;
            int offset = 0;
            string tmp = null;
            string sBuffer;
            byte[] buffer;

            try
            {
                try
                {
                    // GetTempFileName creates an empty file under the returned name. CopyFile
                    // without an overwrite flag fails when the target exists, so that placeholder
                    // is deleted first.
                    tmp = System.IO.Path.GetTempFileName();

                    if (My.MyProject.Computer.FileSystem.FileExists(tmp))
                        My.MyProject.Computer.FileSystem.DeleteFile(tmp);

                    My.MyProject.Computer.FileSystem.CopyFile(filepath, tmp);
                }
                catch (Exception ex)
                {
                    // SetProjectError records the exception in the Visual Basic Err state. The
                    // wrapper thrown here is still inside the outer try, so the outer handler
                    // catches it and wraps it a second time.
                    ProjectData.SetProjectError(ex);
                    throw new Exception("Failed to create temporary backup of file before removing OLE header. Description: " + ex.Message, ex);
                }

                // The file length sizes the byte buffer, so the whole file is held in memory at
                // once, not just the header.
                long bytes = FileSystem.FileLen(filepath);
                {
                    var stream = new System.IO.FileStream(filepath, System.IO.FileMode.Open);
                    try
                    {
                        buffer = new byte[bytes];
                        stream.Read(buffer, 0, (int)bytes);
                        // The stream is closed before Kill below, because an open handle on the
                        // file would stop it from being deleted.
                        stream.Close();
                    }
                    finally
                    {
                        if (stream != null)
                            stream.Dispose();
                    }

                    // Only the first 128 bytes are decoded, as ASCII, for the prefix tests.
                    // Shorter files are decoded whole, because GetString throws when the requested
                    // count runs past the end of the array.
                    if (buffer.Length < 128)
                        sBuffer = Encoding.ASCII.GetString(buffer, 0, buffer.Length);
                    else
                    {
                        sBuffer = Encoding.ASCII.GetString(buffer, 0, 128);
                    }
                }

                // From here until the final DeleteFile the only full copy of the data is the
                // temporary file plus the in-memory buffer. The catch block relies on that
                // temporary file to rebuild the original.
                FileSystem.Kill(filepath);

                // Determine OLE Header Type
                if (Operators.CompareString(Strings.Left(sBuffer, 3), "FFL", false) == 0)
                    headerType = 0;
                else if (Operators.CompareString(Strings.Left(sBuffer, 6), "OLEOBJ", false) == 0)
                    headerType = 1;
                else if (Operators.CompareString(Strings.Left(sBuffer, 20), "OLEOBJStdFileEditing", false) == 0)
                    headerType = 2;

                // headerType starts at 0, so a file with none of the three prefixes also takes the
                // first case. It is then cut after its first \x1A if one appears in the first 128
                // bytes, or written back whole when InStr finds none and returns 0.
                switch (headerType)
                {
                    case 0: // FFL
                        // InStr gives the 1-based position of \x1A, and using that number as a
                        // 0-based index starts the write one byte past the marker. Example: "FFL"
                        // plus six header bytes puts \x1A tenth, InStr returns 10, and buffer[10],
                        // the eleventh byte, is the first byte kept.
                        offset = Strings.InStr(1, sBuffer, "\x1A");
                        break;

                    case 1: // OLEOBJ
                        // A fixed 56-byte prefix is dropped for this header, regardless of its
                        // content.
                        offset = 56;
                        break;

                    case 2: // OLEOBJStdFileEditing 
                        break;
                }

                {
                    // FileMode.Create makes a fresh file at the deleted path. Writing
                    // buffer.Length - offset bytes starting at offset keeps everything after the
                    // header. Example: a 1,000-byte file with offset 56 becomes a 944-byte file.
                    var stream = new System.IO.FileStream(filepath, System.IO.FileMode.Create);
                    try
                    {
                        stream.Write(buffer, offset, buffer.Length - offset);
                        stream.Close();
                    }
                    finally
                    {
                        if (stream != null)
                            stream.Dispose();
                    }
                }

                // The backup is removed only after the write has finished, so a failure at any
                // earlier step still finds it for the restore below.
                My.MyProject.Computer.FileSystem.DeleteFile(tmp);
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                // Rebuilds the original from the backup when the backup exists. If the backup step
                // itself failed, nothing has been deleted yet and tmp was either never set or
                // already removed, so the file stays as it was.
                if (tmp != null && My.MyProject.Computer.FileSystem.FileExists(tmp))
                {
                    My.MyProject.Computer.FileSystem.DeleteFile(filepath);
                    My.MyProject.Computer.FileSystem.CopyFile(tmp, filepath);
                    My.MyProject.Computer.FileSystem.DeleteFile(tmp);
                }
                // When the restore steps succeed, callers get this wrapper with the path in its
                // message and the original exception as InnerException.
                throw new Exception("Failed to remove OLE header from file [" + filepath + "]. Error: " + ex.Message, ex);
            }
            finally
            {

                sBuffer = null;
                offset = 0;
                tmp = null;
            }
        }

        /// <summary>
        /// Classifies filepath, returns the result and also stores it in the instance fields.
        /// Exceptions raised in its body are caught and turned into an Unknown result rather than
        /// passed to the caller. StopOnUnknown only has an effect when a debug listener is
        /// attached.
        /// </summary>
        public FileInfo InspectFile(string filepath, bool StopOnUnknown = false)
        {
            // Declared outside the try so the finally block can dispose whichever reader was
            // assigned to it last.
            System.IO.StreamReader sr = null;
            FileInfo ret = default;
            // Set only after filepath has been pointed at a temporary copy; the finally block uses
            // it to know that filepath must be deleted.
            bool IsEmbeddedHTML = false;
            // Both the fields and ret are reset up front, so a result from an earlier call cannot
            // carry over into this one, including on the early return for tiny files.
            isEmbedded = false;
            FileType = "";
            fileExtension = "";
            isImage = false;
            ret.Embedded = false;
            ret.Extension = "";
            ret.TypeName = "Unknown";
            ret.MimeType = "";
            ret.ProgramId = "";
            // Number of characters to read: the file length, capped at 4096. Example: a
            // 10,000-byte file is read as 4096 characters, a 100-byte file as all 100.
            long size = 4096;
            char[] buffer;
            string sBuffer;
            int headerLength;

            try
            {
                // Create necessary objects
                size = FileSystem.FileLen(filepath);
                // Files under three bytes return the start values unclassified; the finally block
                // still runs on this path.
                if (size < 3)
                {
                    return ret;
                }
                else if (size > 4096)
                    size = 4096;

                // detectEncodingFromByteOrderMarks is false, so a leading byte-order mark stays in
                // the text instead of being consumed. When the default encoding is single-byte,
                // each character position then equals its byte position, and every signature and
                // Mid offset below depends on that alignment.
                sr = new System.IO.StreamReader(filepath, Encoding.Default, false, (int)size);
                // One extra slot is allocated, but only size characters become sBuffer; unread
                // slots stay '\0'.
                buffer = new char[(int)size + 1];
                sr.ReadBlock(buffer, 0, (int)size);
                sr.Close();
                sBuffer = new string(buffer, 0, (int)size);

                // correct for ole header
                if (Operators.CompareString(Strings.Left(sBuffer, 3), "FFL", false) == 0)
                {
                    isEmbedded = true;
                    ret.Embedded = true;
                    // The same InStr offset rule as in RemoveOleHeader: the 1-based position of
                    // \x1A, used as a 0-based start, skips the marker itself. Only sBuffer is
                    // trimmed; buffer and the file keep the prefix, so later rereads of the file
                    // see it again unless RemoveOleHeader has run on a copy.
                    headerLength = Strings.InStr(1, sBuffer, "\x1A");
                    sBuffer = new string(buffer, headerLength, (int)(size - headerLength));
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 6), "OLEOBJ", false) == 0)
                {
                    isEmbedded = true;
                    ret.Embedded = true;
                    // Example: for a 4096-character read, sBuffer becomes the 4040 characters
                    // after the fixed 56-character prefix, so the tests below see the payload's
                    // own start.
                    headerLength = 56;
                    sBuffer = new string(buffer, headerLength, (int)(size - headerLength));
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 20), "OLEOBJStdFileEditing", false) == 0)
                {
                    isEmbedded = true;
                    ret.Embedded = true;
                }

                // Start of the first-match chain. Each branch tests a prefix of the trimmed
                // sBuffer, and the first hit sets every result, so order matters wherever one
                // signature overlaps another. UCase makes this one test case-insensitive. The
                // non-short-circuit '|' evaluates both comparisons but yields the same result as
                // '||'.
                if (Operators.CompareString(Strings.UCase(Strings.Left(sBuffer, 3)), "II*", false) == 0 | Operators.CompareString(Strings.UCase(Strings.Left(sBuffer, 3)), "MM*", false) == 0)
                {
                    FileType = "Image";
                    ret.Extension = "TIF";
                    ret.TypeName = "Tagged Image Format";
                    ret.MimeType = "image/tiff";
                    isImage = true;
                    fileExtension = "tif";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 5), "GIF89", false) == 0 | Operators.CompareString(Strings.Left(sBuffer, 5), "GIF87", false) == 0)
                {
                    isImage = true;
                    ret.Extension = "GIF";
                    ret.TypeName = "Graphics Interchange Format";
                    ret.MimeType = "image/gif";
                    FileType = "Image";
                    fileExtension = "gif";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 8), Conversions.ToString(Strings.Chr(137)) + "PNG" + "\r" + "\n" + "\x1A" + "\n", false) == 0)
                {
                    // Strings.Chr turns codes above 127 into characters through the current ANSI
                    // code page. This and the other high-code signatures therefore match the raw
                    // bytes only when the default encoding decodes the file with that same code
                    // page.
                    isImage = true;
                    ret.Extension = "PNG";
                    ret.TypeName = "Portable Network Graphics";
                    ret.MimeType = "image/png";
                    FileType = "Image";
                    fileExtension = "png";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 1), "\n", false) == 0 & Operators.CompareString(Strings.Mid(sBuffer, 2, 1), "\x1", false) == 0)
                {
                    // Matched on the first character plus Mid(sBuffer, 2, 1), which is the second
                    // character because Mid counts from 1.
                    isImage = true;
                    ret.Extension = "PCX";
                    ret.TypeName = "Paintbrush Bitmap Graphic";
                    ret.MimeType = "image/pcx";
                    FileType = "Image";
                    fileExtension = "pcx";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 2), Conversions.ToString(Strings.Chr(255)) + Conversions.ToString(Strings.Chr(216)), false) == 0)
                {
                    isImage = true;
                    ret.Extension = "JPG";
                    ret.TypeName = "Joint Photographic Experts Group";
                    ret.MimeType = "image/jpeg";
                    FileType = "Image";
                    fileExtension = "jpg";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 2), "MB", false) == 0)
                {
                    // This "MB" test and the "BM" test after it produce identical BMP results.
                    isImage = true;
                    ret.Extension = "BMP";
                    ret.TypeName = "Bitmap";
                    ret.MimeType = "image/bmp";
                    FileType = "Image";
                    fileExtension = "bmp";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 2), "BM", false) == 0)
                {
                    isImage = true;
                    ret.Extension = "BMP";
                    ret.TypeName = "Bitmap";
                    ret.MimeType = "image/bmp";
                    FileType = "Image";
                    fileExtension = "bmp";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 3), "EP*", false) == 0)
                {
                    // From here through the C4D branch, Image-category results leave isImage
                    // false. IsImageFile is then false even though ProbableType reads "Image".
                    FileType = "Image";
                    isImage = false;
                    ret.Extension = "MDI";
                    ret.TypeName = "Office Document Imaging File";
                    ret.MimeType = "";
                    ret.ProgramId = "MSPaper.Document";
                    fileExtension = "mdi";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), ":" + Conversions.ToString(Strings.Chr(222)) + "h" + Conversions.ToString(Strings.Chr(177)), false) == 0)
                {
                    FileType = "Image";
                    isImage = false;
                    ret.Extension = "DCX";
                    ret.TypeName = "DCX Graphic File";
                    ret.MimeType = "";
                    ret.ProgramId = "";
                    fileExtension = "dcx";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 8), "\x1" + "\0" + "\0" + "\0" + "X" + "\0" + "\0" + "\0", false) == 0)
                {
                    FileType = "Image";
                    isImage = false;
                    ret.Extension = "EMF";
                    ret.TypeName = "Enhanced Windows Metafile";
                    ret.MimeType = "";
                    ret.ProgramId = "";
                    fileExtension = "emf";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "\0" + "\0" + "\x1" + "\0", false) == 0)
                {
                    FileType = "Icon";
                    isImage = false;
                    ret.Extension = "ico";
                    ret.TypeName = "Icon";
                    ret.MimeType = "";
                    ret.ProgramId = "";
                    fileExtension = "ico";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "\0" + "\0" + "\x1" + "\0", false) == 0)
                {
                    FileType = "Icon";
                    isImage = false;
                    ret.Extension = "ico";
                    ret.TypeName = "Icon";
                    ret.MimeType = "";
                    ret.ProgramId = "";
                    fileExtension = "ico";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), Conversions.ToString(Strings.Chr(255)) + "WPG", false) == 0)
                {
                    isImage = false;
                    FileType = "Image";
                    ret.Extension = "WPG";
                    ret.TypeName = "Word Perfect Graphic";
                    ret.MimeType = "audio/wmf";
                    fileExtension = "wpg";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "~BK" + "\0" + "", false) == 0)
                {
                    FileType = "Image";
                    isImage = false;
                    ret.Extension = "PSP";
                    ret.TypeName = "PaintShop Pro Image File";
                    ret.MimeType = "";
                    ret.ProgramId = "";
                    fileExtension = "psp";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 7), "C4DC4D6", false) == 0)
                {
                    FileType = "Image";
                    isImage = false;
                    ret.Extension = "C4D";
                    ret.TypeName = "Cinema 4D 3D Model";
                    ret.MimeType = "";
                    ret.ProgramId = "";
                    fileExtension = "c4d";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "(DWF", false) == 0)
                {
                    FileType = "AutoCad";
                    ret.Extension = "DWF";
                    ret.TypeName = "Autodesk Design Web Format";
                    ret.MimeType = "application/dwf";
                    ret.ProgramId = "dwffile";
                    fileExtension = "DWF";
                    isImage = false;
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 6), "AC1015", false) == 0)
                {
                    // An exact six-character match, so drawings whose header carries any other
                    // version string fall through to later tests and are not reported as DWG.
                    FileType = "AutoCad";
                    fileExtension = "DWG";
                    ret.Extension = "DWG";
                    ret.TypeName = "AutoCAD Drawing Database";
                    ret.MimeType = "application/dwg";
                    ret.ProgramId = "AutoCAD.Drawing.16";
                    isImage = false;
                }
                else if (Operators.CompareString(Strings.Mid(sBuffer, 4, 2), Conversions.ToString(Strings.Chr(175)) + "\x11", false) == 0)
                {
                    // Mid(sBuffer, 4, 2) compares the fourth and fifth characters. This branch and
                    // the FLC branch further down differ only in the fifth character, so both
                    // report the same TypeName and MIME string but different extensions.
                    isImage = false;
                    FileType = "Audio\\Video";
                    ret.Extension = "FLI";
                    ret.TypeName = "FLIC Animation";
                    ret.MimeType = "video/fli";
                    fileExtension = "fli";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), ".snd", false) == 0)
                {
                    FileType = "Audio\\Video";
                    fileExtension = "au";
                    ret.Extension = "AU";
                    ret.TypeName = "SoundMachine Audio File";
                    ret.MimeType = "video/au";
                    isImage = false;
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), ".ra" + Conversions.ToString(Strings.Chr(253)), false) == 0)
                {
                    FileType = "Audio\\Video";
                    isImage = false;
                    fileExtension = "ra";
                    ret.Extension = "RA";
                    ret.TypeName = "Real Audio";
                    ret.MimeType = "video/ra";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "mdat", false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    fileExtension = "mov";
                    ret.Extension = "MOV";
                    ret.TypeName = "QuickTime Video";
                    ret.MimeType = "video/mov";
                }
                else if (Operators.CompareString(Strings.Mid(sBuffer, 4, 2), Conversions.ToString(Strings.Chr(175)) + "\x12", false) == 0)
                {
                    FileType = "Audio\\Video";
                    isImage = false;
                    fileExtension = "flc";
                    ret.Extension = "FLC";
                    ret.TypeName = "FLIC Animation";
                    ret.MimeType = "video/fli";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 6), "FORM..", false) == 0)
                {
                    // CompareString with false is a plain binary comparison, so the two dots are
                    // literal characters that must appear in the file, not wildcards.
                    FileType = "Audio\\Video";
                    isImage = false;
                    fileExtension = "aifc";
                    ret.Extension = "AIFC";
                    ret.TypeName = "Audio Interchange File";
                    ret.MimeType = "QuickTime.aifc";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "\0" + "\0" + "\x1" + Conversions.ToString(Strings.Chr(179)), false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    fileExtension = "mpg";
                    ret.Extension = "MPG";
                    ret.TypeName = "MPEG Movie";
                    ret.MimeType = "";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "MThd", false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    fileExtension = "mid";
                    ret.Extension = "MID";
                    ret.TypeName = "Musical Instrument Digital Interface";
                    ret.MimeType = "";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 3), "ID3", false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    fileExtension = "mp3";
                    ret.Extension = "mp3";
                    ret.TypeName = "MP3 Audio File";
                    ret.MimeType = "audio/mp3";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "AVI ", false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    fileExtension = "avi";
                    ret.Extension = "AVI";
                    ret.TypeName = "Audio Video Interleave";
                    ret.MimeType = "audio/avi";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "RIFF", false) == 0)
                {
                    // Any file with these four starting characters is labelled WAV; no later byte
                    // is checked.
                    isImage = false;
                    FileType = "Audio\\Video";
                    ret.Extension = "WAV";
                    ret.TypeName = "Waveform Audio";
                    ret.MimeType = "audio/wav";
                    fileExtension = "wav";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), Conversions.ToString(Strings.Chr(215)) + Conversions.ToString(Strings.Chr(205)) + Conversions.ToString(Strings.Chr(198)) + Conversions.ToString(Strings.Chr(154)), false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    ret.Extension = "WMF";
                    ret.TypeName = "Windows Media File";
                    ret.MimeType = "audio/wmf";
                    fileExtension = "wmf";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "0" + "&" + Conversions.ToString(Strings.Chr(178)) + "u", false) == 0)
                {
                    isImage = false;
                    FileType = "Audio\\Video";
                    ret.Extension = "WMV";
                    ret.TypeName = "Windows Media Video";
                    ret.MimeType = "video/wmv";
                    fileExtension = "wmv";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "%PDF", false) == 0)
                {
                    // Both markers are searched anywhere in the first 4096 characters, ignoring
                    // case, and a result above 0 suffices because position 0 holds "%PDF".
                    // Example: a file that is not linearized and whose catalog object starts
                    // beyond the first 4096 bytes lands in the image branch with MIME "image/pdf".
                    if (sBuffer.IndexOf("/Catalog", StringComparison.CurrentCultureIgnoreCase) > 0 | sBuffer.IndexOf("/Linearized", StringComparison.CurrentCultureIgnoreCase) > 0)
                    {
                        isImage = false;
                        FileType = "Document";
                        ret.MimeType = "application/pdf";
                    }
                    else
                    {
                        isImage = true;
                        FileType = "Image";
                        ret.MimeType = "image/pdf";
                    }

                    ret.Extension = "PDF";
                    ret.TypeName = "Portable Document Format";
                    fileExtension = "pdf";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), Conversions.ToString(Strings.Chr(255)) + "WPC", false) == 0)
                {
                    // Unlike every other Document result, this branch sets isImage true.
                    isImage = true;
                    ret.Extension = "WP";
                    ret.TypeName = "Word Perfect Document";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "wp";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 6), "\x1A" + "\0" + "\0" + "\x3" + "\0" + "\0", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "NSF";
                    ret.TypeName = "Lotus Notes Database/Template";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "nsf";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 7), "", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "ADX";
                    ret.TypeName = "Lotus Approach ADX file";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "adx";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 5), " " + "\0" + "`" + "@" + "`", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "WK1";
                    ret.TypeName = "Lotus 123 v1 Worksheet";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "wk1";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 8), "\0" + "\0" + "\x1A" + "\0" + "\x7" + Conversions.ToString(Strings.Chr(128)) + "\x1" + "\0", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "FM3";
                    ret.TypeName = "Lotus 123 v3 FMT file";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "fm3";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 5), " " + "\0" + "h" + "\0" + " ", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "FMT";
                    ret.TypeName = "Lotus 123 v4 FMT file";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "fmt";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 8), "" + "" + "" + "" + "" + "" + "" + "" + "", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "AMI";
                    ret.TypeName = "Lotus Ami Pro";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "ami";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 8), "" + "" + "" + "" + "" + "" + "" + "" + "\0", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "WK4";
                    ret.TypeName = "Lotus 123 v5";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "wk4";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 8), "" + "" + "" + "" + "" + "" + "" + "" + "\0", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "WK3";
                    ret.TypeName = "Lotus 123 v3 Worksheet";
                    ret.MimeType = "";
                    FileType = "Document";
                    fileExtension = "wk3";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 5), "{" + "\\" + "r" + "t" + "f", false) == 0)
                {
                    isImage = false;
                    ret.Extension = "RTF";
                    ret.TypeName = "Rich Text Format";
                    ret.MimeType = "text/rtf";
                    FileType = "Document";
                    fileExtension = "rtf";
                }
                else if (Operators.CompareString(Strings.Mid(sBuffer, 5, 15), "Standard Jet DB", false) == 0)
                {
                    // Mid(sBuffer, 5, 15) takes 15 characters starting at 1-based position 5, so
                    // the text must begin right after the first four bytes.
                    isImage = false;
                    ret.Extension = "MDB";
                    ret.TypeName = "Access Database";
                    ret.MimeType = "application/msaccess";
                    FileType = "Database";
                    fileExtension = "mdb";
                }
                else if (Operators.CompareString(Strings.Left(sBuffer, 4), "PK" + "\x3" + "\x4", false) == 0)
                {
                    // Only files with the full four-character local-header start land here. A bare
                    // "PK" start is caught much later, in the fallback chain.
                    isImage = false;
                    FileType = "Document";
                    // The mars MIME string is searched anywhere in the first 4096 characters and
                    // wins first. Next, the content-types entry name anywhere in the first 50
                    // characters makes the result DOCX, so any package naming that entry there
                    // gets the DOCX label. Everything else is reported as a plain ZIP archive.
                    if (sBuffer.Contains("application/vnd.adobe.x-mars"))
                    {
                        ret.Extension = "mars";
                        ret.TypeName = "MARS Document Format";
                        ret.MimeType = "application/vnd.adobe.x-mars";
                        fileExtension = "mars";
                    }
                    else if (Strings.InStr(Strings.Left(sBuffer, 50), "[Content_Types].xml", Microsoft.VisualBasic.CompareMethod.Binary) != 0)
                    {
                        ret.Extension = "DOCX";
                        ret.TypeName = "Microsoft Office Open XML Format Document";
                        ret.MimeType = "application/msword";
                        fileExtension = "docx";
                    }
                    else
                    {
                        ret.Extension = "ZIP";
                        ret.TypeName = "Compressed Archive File";
                        ret.MimeType = "application/zip";
                        ret.ProgramId = "";
                        FileType = "Zip File";
                        fileExtension = "zip";
                    }
                }
                else
                {
                    // Turns true once a reader stage below leaves a non-empty FileType. While it
                    // stays false, control drops into the fallback chain after this block. That
                    // includes files that matched the eight-character signature but were settled
                    // by none of its three readers.
                    bool resolved = false;

                    // This eight-character signature routes the file through three readers in
                    // turn: DSOFile, then DocProps, then a wider text scan. Each later reader is
                    // tried only while FileType is still empty.
                    if (Operators.CompareString(Strings.Left(sBuffer, 8), Conversions.ToString(Strings.Chr(208)) + Conversions.ToString(Strings.Chr(207)) + "\x11" + Conversions.ToString(Strings.Chr(224)) + Conversions.ToString(Strings.Chr(161)) + Conversions.ToString(Strings.Chr(177)) + "\x1A" + Conversions.ToString(Strings.Chr(225)), false) == 0)
                    {
                        if (isEmbedded)
                        {
                            Microsoft.VisualBasic.VBMath.Randomize(DateAndTime.Timer);
                            // The copy is placed next to the original under a name built from
                            // filepath, the current minutes and seconds, and a random fraction
                            // seeded from the timer. This makes a clash with an existing file
                            // unlikely.
                            string tmp = filepath + ".ext_ " + Strings.Format(DateAndTime.Now, "mmss") + Conversions.ToString(Microsoft.VisualBasic.VBMath.Rnd());
                            Microsoft.VisualBasic.FileSystem.FileCopy(filepath, tmp);
                            // From here on filepath names the copy, so the readers, the rereads
                            // below and the finally block's delete all act on it and never on the
                            // caller's file. RemoveOleHeader then strips the prefix from the copy
                            // so the readers see the file without it.
                            filepath = tmp;
                            IsEmbeddedHTML = true;
                            RemoveOleHeader(tmp, "Document");
                        }

                        // Declared outside the try so the finally block can still close it when
                        // opening or reading throws.
                        OleDocumentPropertiesClass document = null;
                        try
                        {
                            document = new OleDocumentPropertiesClass();
                            document.Open(filepath, true, DSOFile.dsoFileOpenOptions.dsoOptionOpenReadOnlyIfNoWriteAccess);
                            Debug.WriteLine("Filetype: " + document.OleDocumentFormat + ": " + document.OleDocumentType);

                            // CompareString treats null and the empty string as equal, so this
                            // branch runs when DSOFile reports no document type at all or an empty
                            // one. The type is then guessed from markers in the first 4096
                            // characters.
                            if (Operators.CompareString(document.OleDocumentType, null, false) == 0)
                            {
                                // This marker and the last one in this group have '\0' after each
                                // character. That matches text stored two bytes per character once
                                // each byte was decoded to one char. Binary compare makes them
                                // case-sensitive, while the middle marker uses Text compare and
                                // ignores case.
                                if (Strings.InStr(1, sBuffer, "_" + "\0" + "_" + "\0" + "s" + "\0" + "u" + "\0", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
                                {
                                    FileType = "Document";
                                    fileExtension = "msg";
                                    ret.Extension = "MSG";
                                    ret.TypeName = "Exchange Mail Message";
                                    ret.MimeType = "application/msoutlook";
                                }
                                else if (Strings.InStr(1, sBuffer, "Visio (TM) Drawing", Microsoft.VisualBasic.CompareMethod.Text) > 0)
                                {
                                    FileType = "Document";
                                    ret.Extension = "VSD";
                                    ret.TypeName = "Microsoft Visio Drawing";
                                    ret.MimeType = "application/visio";
                                    fileExtension = "vsd";
                                }
                                else if (Strings.InStr(1, sBuffer, "W" + "\0" + "o" + "\0" + "r" + "\0" + "d" + "\0" + "D" + "\0" + "o" + "\0", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
                                {
                                    FileType = "Document";
                                    ret.Extension = "DOC";
                                    ret.TypeName = "Microsoft Office Document";
                                    ret.MimeType = "application/msword";
                                    fileExtension = "doc";
                                }
                                else
                                {
                                    // No marker matched: FileType stays empty, so resolved ends
                                    // false and the DocProps reader is tried next.
                                    FileType = "";
                                    isImage = false;
                                    fileExtension = "";
                                }
                            }
                            else
                            {
                                // ToUpper makes the type-name comparisons below case-insensitive,
                                // but each name must match exactly. Any other reported type falls
                                // through to the same three marker searches as the no-type branch.
                                // If those also fail, FileType stays empty and DocProps is tried.
                                string strDocType = document.OleDocumentType.ToUpper();
                                // Stays true except when one of the three marker searches decided
                                // the type. In those cases the document is left open here and the
                                // finally block closes it instead.
                                bool closeDocument = true;
                                if (Operators.CompareString(strDocType, "MICROSOFT OFFICE WORD", false) == 0)
                                {
                                    ret.Extension = "DOC";
                                    ret.TypeName = "Microsoft Office Document";
                                    ret.MimeType = "application/msword";
                                    FileType = "Document";
                                    fileExtension = "doc";
                                }
                                else if (Operators.CompareString(strDocType, "MICROSOFT WORD 9.0", false) == 0)
                                {
                                    ret.Extension = "DOC";
                                    ret.TypeName = "Microsoft Office Document";
                                    ret.MimeType = "application/msword";
                                    FileType = "Document";
                                    fileExtension = "doc";
                                }
                                else if (Operators.CompareString(strDocType, "PERLMSI", false) == 0 || Operators.CompareString(strDocType, "MICROSOFT INSTALLER", false) == 0 || Operators.CompareString(strDocType, "WINDOWS INSTALLER", false) == 0)
                                {
                                    ret.Extension = "MSI";
                                    ret.TypeName = "Microsoft Installer";
                                    ret.MimeType = "application/x-ole-stirage";
                                    FileType = "Application";
                                    fileExtension = "msi";
                                }
                                else if (Operators.CompareString(strDocType, "MICROSOFT EXCEL", false) == 0 || Operators.CompareString(strDocType, "MICROSOFT EXCEL WORKSHEET", false) == 0)
                                {
                                    FileType = "Document";
                                    ret.Extension = "XLS";
                                    ret.TypeName = "Microsoft Excel Document";
                                    ret.MimeType = "application/msexcel";
                                    fileExtension = "xls";
                                }
                                else if (Operators.CompareString(strDocType, "VISUAL STUDIO INSTALLER", false) == 0)
                                {
                                    ret.Extension = "WIP";
                                    ret.TypeName = "Windows Installer Package";
                                    ret.MimeType = "";
                                    FileType = "Application";
                                    fileExtension = "wip";
                                }
                                else if (Operators.CompareString(strDocType, "MICROSOFT OFFICE POWERPOINT", false) == 0)
                                {
                                    FileType = "Document";
                                    ret.Extension = "PPT";
                                    ret.TypeName = "PowerPoint Presentation";
                                    ret.MimeType = "application/mspowerpoint";
                                    fileExtension = "ppt";
                                }
                                else if (Strings.InStr(1, sBuffer, "_" + "\0" + "_" + "\0" + "s" + "\0" + "u" + "\0", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
                                {
                                    FileType = "Document";
                                    fileExtension = "msg";
                                    ret.Extension = "MSG";
                                    ret.TypeName = "Exchange Mail Message";
                                    ret.MimeType = "application/msoutlook";
                                    closeDocument = false;
                                }
                                else if (Strings.InStr(1, sBuffer, "Visio (TM) Drawing", Microsoft.VisualBasic.CompareMethod.Text) > 0)
                                {
                                    FileType = "Document";
                                    ret.Extension = "VSD";
                                    ret.TypeName = "Microsoft Visio Drawing";
                                    ret.MimeType = "application/visio";
                                    fileExtension = "vsd";
                                    closeDocument = false;
                                }
                                else if (Strings.InStr(1, sBuffer, "W" + "\0" + "o" + "\0" + "r" + "\0" + "d" + "\0" + "D" + "\0" + "o" + "\0", Microsoft.VisualBasic.CompareMethod.Binary) > 0)
                                {
                                    FileType = "Document";
                                    ret.Extension = "DOC";
                                    ret.TypeName = "Microsoft Office Document";
                                    ret.MimeType = "application/msword";
                                    fileExtension = "doc";
                                    closeDocument = false;
                                }

                                // Closing and then clearing document here stops the finally block
                                // from calling Close a second time on the same object.
                                if (closeDocument)
                                {
                                    isImage = false;
                                    document.Close(false);
                                    document = null;
                                }
                            }

                            // Any non-empty FileType from the branches above counts as resolved,
                            // which skips DocProps, the text scan and the fallback chain.
                            resolved = Operators.CompareString(FileType, "", false) != 0;
                        }
                        catch (Exception ex)
                        {
                            // Any exception from creating, opening or reading the DSOFile object
                            // is absorbed here. The Err state is cleared again and resolved stays
                            // false, so the DocProps reader gets its turn.
                            ProjectData.SetProjectError(ex);

                            FileType = "";
                            isImage = false;
                            fileExtension = "";

                            ProjectData.ClearProjectError();
                        }
                        finally
                        {
                            // Closes the document in the three cases that kept it open, and after
                            // a failure that happened once the object was opened.
                            if (document != null)
                                document.Close(false);
                        }

                        if (!resolved && Operators.CompareString(FileType, "", false) == 0)
                        {
                            DocProps.DocProperties DP = null;
                            try
                            {
                                DocProps.Consts DPConsts;

                                // The constants object supplies the identifier of the
                                // summary-information property set. The property read from that
                                // set is the application name.
                                DPConsts = new DocProps.ConstsClass();
                                DP = new DocProps.DocPropertiesClass();
                                DP.BindToFile(filepath);
                                var summaryInformation = DP.GetPropertySet(DPConsts.FMTID_SummaryInformation);
                                // Only FileType changes here: ret keeps its start values and
                                // fileExtension stays empty. On success the caller sees the
                                // application name through ProbableType, while the returned
                                // FileInfo still has an empty Extension and TypeName "Unknown". A
                                // null or empty name leaves resolved false.
                                FileType = Conversions.ToString(summaryInformation.GetProperty(DocProps.SummaryInfo.siAppName));
                                resolved = Operators.CompareString(FileType, "", false) != 0;
                            }
                            catch (Exception ex)
                            {
                                ProjectData.SetProjectError(ex);

                                FileType = "";
                                isImage = false;
                                fileExtension = "";

                                ProjectData.ClearProjectError();
                            }
                            finally
                            {
                                if (DP != null)
                                {
                                    DP.Release();
                                    DP = null;
                                }
                            }
                        }

                        // Last reader: plain marker strings are searched over far more of the file
                        // than the 4096-character prefix. The scan reads filepath, which by now is
                        // the stripped copy if the file was embedded.
                        if (!resolved && Operators.CompareString(FileType, "", false) == 0)
                        {
                            // 524289 is one past 512 KiB, so files up to 524,288 bytes are read
                            // whole and larger ones as their first and last 262,144 characters.
                            // Example: a 1,000,000-byte file is read from offset 0 through
                            // 262,143, then from offset 737,856 to the end, and the two pieces are
                            // joined.
                            if (FileSystem.FileLen(filepath) < 524289)
                            {
                                size = FileSystem.FileLen(filepath);
                                sr = new System.IO.StreamReader(filepath, Encoding.Default, false, (int)size);
                                buffer = new char[(int)size + 1];
                                sr.ReadBlock(buffer, 0, (int)size);
                                sr.Close();
                                sBuffer = new string(buffer, 0, (int)size);
                            }
                            else
                            {
                                size = 262144;
                                sr = new System.IO.StreamReader(filepath, Encoding.Default, false, (int)size);
                                buffer = new char[(int)size + 1];
                                sr.ReadBlock(buffer, 0, (int)size);
                                sr.Close();
                                sBuffer = new string(buffer, 0, (int)size);
                                size = FileSystem.FileLen(filepath) - 262144;
                                // The tail is decoded as ASCII rather than with the default
                                // encoding. Here size holds the seek offset and also serves as the
                                // reader's buffer size. The seek takes effect because the reader
                                // has not yet buffered anything from the stream.
                                sr = new System.IO.StreamReader(filepath, Encoding.ASCII, false, (int)size);
                                buffer = new char[262145];
                                sr.BaseStream.Seek(size, System.IO.SeekOrigin.Begin);
                                sr.ReadBlock(buffer, 0, 262144);
                                sr.Close();
                                sBuffer += new string(buffer, 0, 262144);
                            }

                            // The DOC markers are searched first, then the XLS ones, then MSG, and
                            // the first hit wins. Three later tests also try the
                            // two-bytes-per-character spelling through ContainsInUnicode, because
                            // text can be stored in that form.
                            if (sBuffer.Contains("Microsoft Office Word 97-2003 Document"))
                            {
                                FileType = "Document";
                                ret.Extension = "DOC";
                                ret.TypeName = "Microsoft Office Document";
                                ret.MimeType = "application/msword";
                                fileExtension = "doc";
                            }
                            else if (sBuffer.Contains("MSWordDoc"))
                            {
                                FileType = "Document";
                                ret.Extension = "DOC";
                                ret.TypeName = "Microsoft Office Document";
                                ret.MimeType = "application/msword";
                                fileExtension = "doc";
                            }
                            else if (sBuffer.Contains("Microsoft Excel Worksheet"))
                            {
                                FileType = "Document";
                                ret.Extension = "XLS";
                                ret.TypeName = "Microsoft Excel Worksheet";
                                ret.MimeType = "application/msexcel";
                                fileExtension = "xls";
                            }
                            else if (sBuffer.Contains("Microsoft Office Excel") || ContainsInUnicode("Microsoft Office Excel", sBuffer))
                            {
                                FileType = "Document";
                                ret.Extension = "XLS";
                                ret.TypeName = "Microsoft Excel Worksheet";
                                ret.MimeType = "application/msexcel";
                                fileExtension = "xls";
                            }
                            else if (sBuffer.Contains("Workbook") || ContainsInUnicode("Workbook", sBuffer))
                            {
                                FileType = "Document";
                                ret.Extension = "XLS";
                                ret.TypeName = "Microsoft Excel Worksheet";
                                ret.MimeType = "application/msexcel";
                                fileExtension = "xls";
                            }
                            else if (sBuffer.Contains("IPM.Note") || ContainsInUnicode("IPM.Note", sBuffer))
                            {
                                FileType = "Document";
                                ret.Extension = "MSG";
                                ret.TypeName = "Microsoft Outlook Email";
                                ret.MimeType = "application/outlook";
                                fileExtension = "msg";
                            }

                            // If nothing matched, FileType is still empty. The fallback chain then
                            // tests prefixes of this rebuilt sBuffer, which now starts at the very
                            // start of the file or of its stripped copy.
                            resolved = Operators.CompareString(FileType, "", false) != 0;
                        }
                    }

                    // Second signature chain. It serves files the first chain did not match, plus
                    // signature-routed files that no reader settled. Many rare formats here set
                    // FileType to the same text as TypeName instead of a shared category label.
                    if (!resolved)
                    {
                        if (Operators.CompareString(Strings.Left(sBuffer, 5), "MIME-", false) == 0)
                        {
                            isImage = false;
                            FileType = "Document";
                            fileExtension = "mht";
                            ret.Extension = "MHT";
                            ret.TypeName = "MHTML Document";
                            ret.MimeType = "message/rfc822";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 2), Conversions.ToString(Strings.Chr(220)) + Conversions.ToString(Strings.Chr(254)), false) == 0)
                        {
                            isImage = false;
                            FileType = "Document";
                            fileExtension = "efx";
                            ret.Extension = "EFX";
                            ret.TypeName = "eFax Fax Document";
                            ret.MimeType = "image/efax";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 5), "%FDF-", false) == 0)
                        {
                            isImage = false;
                            FileType = "Document";
                            fileExtension = "fdf";
                            ret.Extension = "FDF";
                            ret.TypeName = "Acrobat Portable Document Input Form";
                            ret.MimeType = "";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "?_" + "\x3" + "\0", false) == 0)
                        {
                            isImage = false;
                            FileType = "Document";
                            fileExtension = "hlp";
                            ret.Extension = "hlp";
                            ret.TypeName = "Windows Help File";
                            ret.MimeType = "";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 5), "ITSF" + "\x3" + "", false) == 0)
                        {
                            isImage = false;
                            FileType = "Document";
                            fileExtension = "chm";
                            ret.Extension = "chm";
                            ret.TypeName = "Windows Compressed Help File";
                            ret.MimeType = "";
                        }
                        else if (Strings.Left(sBuffer, 20).Contains("(CHIWRITER.4") || Strings.Left(sBuffer, 10).Contains("\\1cw.3"))
                        {
                            isImage = false;
                            FileType = "Document";
                            fileExtension = "chi";
                            ret.Extension = "CHI";
                            ret.TypeName = "ChiWriter Document";
                            ret.MimeType = "";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 5).ToUpper(), "<" + "HTML", false) == 0)
                        {
                            // ToUpper makes the tag test case-insensitive, but the tag must start
                            // at the very first character. Leading whitespace or a byte-order
                            // mark, which the reader keeps, defeats it.
                            isImage = false;
                            ret.Extension = "html";
                            ret.TypeName = "Hypertext";
                            ret.MimeType = "text/html";
                            FileType = "Document";
                            fileExtension = "html";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 14).ToUpper(), "<!DOCTYPE HTML", false) == 0)
                        {
                            isImage = false;
                            ret.Extension = "html";
                            ret.TypeName = "Hypertext";
                            ret.MimeType = "text/html";
                            FileType = "Document";
                            fileExtension = "html";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 5).ToUpper(), "<" + "?" + "X" + "M" + "L", false) == 0)
                        {
                            // The declaration test comes before the SOAP test, so an envelope
                            // preceded by an XML declaration is reported as plain XML. Only a file
                            // whose first characters are the envelope tag itself gets the SOAP
                            // label.
                            isImage = false;
                            ret.Extension = "xml";
                            ret.TypeName = "XML";
                            ret.MimeType = "text/xml";
                            FileType = "XML";
                            fileExtension = "xml";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 10).ToUpper(), "<" + "SOAP" + "-" + "ENV" + ":", false) == 0)
                        {
                            isImage = false;
                            ret.Extension = "xml";
                            ret.TypeName = "XML:SOAP";
                            ret.MimeType = "text/xml";
                            FileType = "XML:SOAP";
                            fileExtension = "xml";
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "R" + "a" + "r" + "!", false) == 0)
                        {
                            // RAR, GZ and plain ZIP results all carry the MIME string
                            // "application/zip"; only Extension and TypeName tell them apart.
                            FileType = "Other";
                            ret.Extension = "rar";
                            ret.TypeName = "RAR Compress File";
                            ret.MimeType = "application/zip";
                            ret.ProgramId = "";
                            fileExtension = "rar";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 2), "P" + "K", false) == 0)
                        {
                            // Reached only by files starting "PK" that lack the full
                            // four-character header tested in the first chain. These get the same
                            // ZIP result as the plain-archive case there.
                            ret.Extension = "ZIP";
                            ret.TypeName = "Compressed Archive File";
                            ret.MimeType = "application/zip";
                            ret.ProgramId = "";
                            FileType = "Zip File";
                            fileExtension = "zip";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 3), "\x1F" + Conversions.ToString(Strings.Chr(139)) + "\x8", false) == 0)
                        {
                            ret.Extension = "gz";
                            ret.TypeName = "GZ Compressed File";
                            ret.MimeType = "application/zip";
                            ret.ProgramId = "";
                            FileType = "Zip File";
                            fileExtension = "gz";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "GCAX", false) == 0)
                        {
                            ret.Extension = "GCA";
                            ret.TypeName = "G Compression Archiver Compressed File";
                            ret.MimeType = "application/x-gca-compressed";
                            ret.ProgramId = "";
                            FileType = "Zip File";
                            fileExtension = "gca";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "MSCF", false) == 0)
                        {
                            ret.Extension = "CAB";
                            ret.TypeName = "Cabinet File";
                            ret.MimeType = "vnd.ms-cab-compressed";
                            ret.ProgramId = "";
                            FileType = "Cabinet File";
                            fileExtension = "cab";
                            isImage = false;
                        }
                        else if (Strings.Left(sBuffer, 10).Contains("CAZIP"))
                        {
                            ret.Extension = "CAZ";
                            ret.TypeName = "Computer Associates Archive";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            FileType = "Computer Associates Archive";
                            fileExtension = "caz";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 5), "-" + "lh5" + "-", false) == 0)
                        {
                            ret.Extension = "CAR";
                            ret.TypeName = "CAR Archive Compressed Archive";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            FileType = "CAR Archive Compressed Archive";
                            fileExtension = "car";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "ISC" + "(", false) == 0)
                        {
                            // Shares the CAB extension with the cabinet branch above, so FileType
                            // or TypeName is needed to tell the two apart.
                            ret.Extension = "CAB";
                            ret.TypeName = "Install Shield v5.x or 6.x Compressed File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            FileType = "Install Shield Compressed File";
                            fileExtension = "cab";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 7), "*" + "*" + "ACE" + "*" + "*", false) == 0)
                        {
                            // The same ACE extension is also returned by a later branch with a
                            // different FileType.
                            ret.Extension = "ACE";
                            ret.TypeName = "Compressed Archive File";
                            ret.MimeType = "application/x-compressed application/x-ace";
                            ret.ProgramId = "";
                            FileType = "WinAce Compressed File";
                            fileExtension = "ace";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "CHL" + "!", false) == 0)
                        {
                            ret.Extension = "CHL";
                            ret.TypeName = "Chile Compressed File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            FileType = "Chile Compressed File";
                            fileExtension = "chl";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "SCh" + "f", false) == 0)
                        {
                            ret.Extension = "CHR";
                            ret.TypeName = "ChArc Compressed File Archive";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            FileType = "ChArc Compressed File Archive";
                            fileExtension = "chr";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 20), "[InternetShortcut]" + Conversions.ToString(Strings.Chr(13)) + "\n", false) == 0)
                        {
                            // The 20-character window is exactly the bracketed section header plus
                            // CR and LF. A file whose first line ends with a bare LF does not
                            // match.
                            FileType = "Shortcut";
                            ret.Extension = "url";
                            ret.TypeName = "Windows Internet Shortcut";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "url";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "PML" + "_", false) == 0)
                        {
                            FileType = "Other";
                            ret.Extension = "pml";
                            ret.TypeName = "Process Monitor Log File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "pml";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 8), "\x3" + "\0" + "\0" + "\0" + Conversions.ToString(Strings.Chr(196)) + "f" + Conversions.ToString(Strings.Chr(196)) + "V", false) == 0)
                        {
                            FileType = "Other";
                            ret.Extension = "evt";
                            ret.TypeName = "Event Log File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "evt";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 8), "REGEDIT4", false) == 0)
                        {
                            FileType = "Other";
                            ret.Extension = "reg";
                            ret.TypeName = "Windows Registry File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "reg";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 7), "" + "L" + "" + "" + "", false) == 0)
                        {
                            FileType = "Shortcut";
                            ret.Extension = "lnk";
                            ret.TypeName = "Windows Link File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "lnk";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 2), "MZ", false) == 0)
                        {
                            // Only these two starting characters are checked; no further header
                            // field is read before the result is set to an application with
                            // extension exe.
                            FileType = "Application";
                            ret.Extension = "exe";
                            ret.TypeName = "Application";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "exe";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "." + "." + "B" + "A", false) == 0)
                        {
                            FileType = "Palm Address Book";
                            ret.Extension = "ABA";
                            ret.TypeName = "Palm Address Book File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "aba";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 4), "ACRS" + "", false) == 0)
                        {
                            FileType = "Authorware File Without Runtime";
                            ret.Extension = "A4P";
                            ret.TypeName = "Authorware File Without Runtime";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "a4p";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 7), Conversions.ToString(Strings.Chr(145)) + Conversions.ToString(Strings.Chr(137)) + Conversions.ToString(Strings.Chr(152)) + "\x19" + "D" + "\0" + "\0", false) == 0)
                        {
                            FileType = "The Bat! Address Book";
                            ret.Extension = "ABD";
                            ret.TypeName = "The Bat! Address Book";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "abd";
                            isImage = false;
                        }
                        else if (Strings.Left(sBuffer, 10).Contains("ABIF.etdir"))
                        {
                            FileType = "ABIF Applied Biosystems Inc. Format";
                            ret.Extension = "AB1";
                            ret.TypeName = "ABIF Applied Biosystems Inc. Format";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "ab1";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 10), ".ATARI7800", false) == 0)
                        {
                            FileType = "Atari 7800 ROM Image";
                            ret.Extension = "A78";
                            ret.TypeName = "Atari 7800 ROM Image";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "a78";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 7), "ACF.002", false) == 0)
                        {
                            FileType = "DB/TextWorks Database Access Control File";
                            ret.Extension = "ACF";
                            ret.TypeName = "DB/TextWorks Database Access Control File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "acf";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 9), Conversions.ToString(Strings.Chr(208)) + Conversions.ToString(Strings.Chr(207)) + "\x11" + Conversions.ToString(Strings.Chr(224)) + Conversions.ToString(Strings.Chr(161)) + Conversions.ToString(Strings.Chr(177)) + "\x1A" + Conversions.ToString(Strings.Chr(225)) + "\0", false) == 0)
                        {
                            // This nine-character test extends the eight-character signature that
                            // sent files into the reader stage. It can therefore match only a file
                            // that went through all three readers without being settled.
                            FileType = "CaseWare Working Papers Compressed Client File";
                            ret.Extension = "AC_";
                            ret.TypeName = "CaseWare Working Papers Compressed Client File";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "ac_";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 13), "\x1" + Conversions.ToString(Strings.Chr(128)) + Conversions.ToString(Strings.Chr(237)) + "\x7F\0" + Conversions.ToString(Strings.Chr(128)) + Conversions.ToString(Strings.Chr(237)) + "\n" + "\0" + "\x3" + Conversions.ToString(Strings.Chr(237)) + "\x3" + "\0", false) == 0)
                        {
                            FileType = "Jupiter Ace Snapshot";
                            ret.Extension = "ACE";
                            ret.TypeName = "Jupiter Ace Snapshot";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "ace";
                            isImage = false;
                        }
                        else if (Operators.CompareString(Strings.Left(sBuffer, 8), "COM1.0" + Conversions.ToString(Strings.Chr(138)) + Conversions.ToString(Strings.Chr(148)), false) == 0)
                        {
                            FileType = "Other";
                            ret.Extension = "cold";
                            ret.TypeName = "ApplicationXtender COLD Document";
                            ret.MimeType = "";
                            ret.ProgramId = "";
                            fileExtension = "cold";
                            isImage = false;
                        }
                        else
                        {
                            // No match. isEmbedded is cleared here, but ret keeps its start values
                            // and its Embedded flag, so the returned TypeName is "Unknown" and
                            // Extension is empty.
                            FileType = "Unknown";
                            isImage = false;
                            isEmbedded = false;
                            fileExtension = "";
                        }
                    }
                }

                // Extension is empty when nothing matched, and also after the DocProps path even
                // when FileType was found there. The prompt appears only with StopOnUnknown set
                // and at least one listener attached. MsgBox blocks the calling thread until it is
                // answered.
                if ((ret.Extension is null || ret.Extension.Trim().Length == 0) && StopOnUnknown && Debug.Listeners.Count > 0)
                {
                    Debug.WriteLine("FileInspector could not determine file type for file: " + filepath);
                    if (Interaction.MsgBox("Do you wish to break? FileInspector could not determine file type for file: " + filepath, Microsoft.VisualBasic.MsgBoxStyle.YesNo) == Microsoft.VisualBasic.MsgBoxResult.Yes)
                        Debugger.Break();
                }

                return ret;
            }
            catch (Exception ex)
            {
                // Any failure in the body, such as a missing or unreadable file, ends in an
                // Unknown result instead of an exception. Only FileType, fileExtension and the
                // text fields of ret are reset; isImage, isEmbedded and ret.Embedded keep whatever
                // the failed pass had set.
                ProjectData.SetProjectError(ex);
                FileType = "Unknown";
                fileExtension = "";

                ret.Extension = "";
                ret.TypeName = "Unknown";
                ret.MimeType = "";
                ret.ProgramId = "";
                ProjectData.ClearProjectError();
                return ret;
            }
            finally
            {
                // Runs on every exit, including the early return for tiny files and the return
                // from the catch block.
                buffer = null;
                sBuffer = null;
                if (sr != null)
                    sr.Dispose();

                // IsEmbeddedHTML is set only after filepath was pointed at the temporary copy, so
                // this deletes the copy and not the caller's file. A failed delete is swallowed,
                // so it cannot replace the result already returned.
                if (IsEmbeddedHTML & My.MyProject.Computer.FileSystem.FileExists(filepath))
                {
                    try
                    {
                        My.MyProject.Computer.FileSystem.DeleteFile(filepath);
                    }
                    catch (Exception ex)
                    {
                        ProjectData.SetProjectError(ex);
                        ProjectData.ClearProjectError();
                    }
                }
            }
        }

        /// <summary>
        /// Returns a default FileInfo whose string fields are null, unlike the empty strings
        /// InspectFile starts from.
        /// </summary>
        private FileInfo ParseOle()
        {
            FileInfo ret = default;
            return ret;
        }
        #endregion


        /// <summary>
        /// Starts with the same empty values that InspectFile resets to, so the properties read
        /// empty strings and false before any inspection.
        /// </summary>
        public FileInspector()
        {
            isEmbedded = false;
            fileExtension = "";
            FileType = "";
            isImage = false;
        }

        /// <summary>
        /// Inspects the file at once and discards the returned FileInfo, so the outcome is
        /// reachable only through the properties. Since InspectFile absorbs its own errors, a bad
        /// path yields Unknown results rather than a constructor exception.
        /// </summary>
        public FileInspector(string FileName, bool StopOnUnknown = false) : this()
        {
            InspectFile(FileName, StopOnUnknown);
        }

        /// <summary>
        /// Builds the two-bytes-per-character spelling of FindString by following each character
        /// with '\0', then searches TestString for it. Example: "IPM" becomes the six characters I,
        /// \0, P, \0, M, \0. That is how the text shows up in sBuffer when the file stores it as
        /// little-endian UTF-16 and each byte was decoded to one char.
        /// </summary>
        private bool ContainsInUnicode(string FindString, string TestString)
        {
            // Exactly twice FindString's length: even slots get the characters, odd slots get
            // '\0'. Since the high byte is always '\0', only characters below 256 can be found
            // this way.
            char[] unicodeChars = new char[FindString.Length * 2];
            int idx = 0;
            string unicodeFindString;
            while (idx <= FindString.Length - 1)
            {
                unicodeChars[idx * 2] = FindString[idx];
                unicodeChars[idx * 2 + 1] = '\0';
                idx += 1;
            }

            unicodeFindString = new string(unicodeChars, 0, unicodeChars.Length);
            // Contains is an ordinal, case-sensitive search, so the converted text must match
            // exactly, including letter case.
            return TestString.Contains(unicodeFindString);
        }
    }
}
