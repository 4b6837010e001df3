// Stand-in for the DSOFile COM library, which can't be had here. Open reads the file as an OLE
// compound file: OleDocumentType is the application name of its summary information (null where
// it has none) and OleDocumentFormat is the class id of its root storage.
using System;
using OleDocumentProperties;

namespace DSOFile
{
    public enum dsoFileOpenOptions
    {
        dsoOptionOpenReadOnlyIfNoWriteAccess
    }

    public class OleDocumentPropertiesClass
    {
        public string OleDocumentFormat { get; private set; }

        public string OleDocumentType { get; private set; }

        // The file is only read, and it is closed again before Open returns.
        public void Open(string sfilename, bool ReadOnly, dsoFileOpenOptions Options)
        {
            var properties = SummaryInformation.Read(sfilename, out Guid classId);
            OleDocumentFormat = classId.ToString("B").ToUpper();
            OleDocumentType = properties != null && properties.TryGetValue(SummaryInformation.AppName, out object name) ? name as string : null;
        }

        public void Close(bool SaveBeforeClose)
        {
            OleDocumentFormat = null;
            OleDocumentType = null;
        }
    }
}
