// Shared by the stand-ins for the DSOFile and DocProps COM libraries, which can't be had here: reads
// the "\u0005SummaryInformation" property set of an OLE compound file. OpenMcdf reads the container;
// the property set itself is read here.
using System;
using System.Collections.Generic;
using System.Text;
using OpenMcdf;

namespace OleDocumentProperties
{
    internal static class SummaryInformation
    {
        internal const string FormatId = "{F29F85E0-4FF9-1068-AB91-08002B27B3D9}";
        internal const int AppName = 18;
        private const int CodePage = 1;

        // Throws where the file isn't a compound file; gives null where it has no summary information.
        // The properties are keyed by their id; only numbers and strings are read.
        internal static Dictionary<int, object> Read(string path, out Guid classId)
        {
            byte[] data;
            using (var root = RootStorage.OpenRead(path))
            {
                classId = root.EntryInfo.CLSID;
                if (!root.TryOpenStream("\u0005SummaryInformation", out CfbStream stream))
                    return null;
                using (stream)
                {
                    data = new byte[stream.Length];
                    int read = 0;
                    while (read < data.Length)
                        read += stream.Read(data, read, data.Length - read);
                }
            }

            int section = -1;
            int sets = BitConverter.ToInt32(data, 24);
            for (int i = 0; i < sets; i++)
            {
                var bytes = new byte[16];
                Array.Copy(data, 28 + 20 * i, bytes, 0, 16);
                if (new Guid(bytes) == new Guid(FormatId))
                    section = BitConverter.ToInt32(data, 44 + 20 * i);
            }
            if (section < 0)
                return null;

            var offsets = new Dictionary<int, int>();
            int count = BitConverter.ToInt32(data, section + 4);
            for (int i = 0; i < count; i++)
                offsets[BitConverter.ToInt32(data, section + 8 + 8 * i)] = section + BitConverter.ToInt32(data, section + 12 + 8 * i);

            Encoding text = Encoding.Default;
            if (offsets.TryGetValue(CodePage, out int codePage))
                text = Encoding.GetEncoding((ushort)BitConverter.ToInt16(data, codePage + 4));

            var properties = new Dictionary<int, object>();
            foreach (var property in offsets)
            {
                int at = property.Value;
                switch (BitConverter.ToUInt16(data, at))
                {
                    case 0x02: // VT_I2
                        properties[property.Key] = BitConverter.ToInt16(data, at + 4);
                        break;
                    case 0x03: // VT_I4
                        properties[property.Key] = BitConverter.ToInt32(data, at + 4);
                        break;
                    case 0x1E: // VT_LPSTR: a byte count, then the text in the set's code page
                        properties[property.Key] = text.GetString(data, at + 8, BitConverter.ToInt32(data, at + 4)).TrimEnd('\0');
                        break;
                    case 0x1F: // VT_LPWSTR: a character count, then UTF-16 text
                        properties[property.Key] = Encoding.Unicode.GetString(data, at + 8, 2 * BitConverter.ToInt32(data, at + 4)).TrimEnd('\0');
                        break;
                }
            }
            return properties;
        }
    }
}
