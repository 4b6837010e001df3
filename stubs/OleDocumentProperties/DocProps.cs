// Stand-in for the DocProps COM library, which can't be had here. It reads the summary information
// property set of an OLE compound file.
using System;
using System.Collections.Generic;
using OleDocumentProperties;

namespace DocProps
{
    public enum SummaryInfo
    {
        siAppName = SummaryInformation.AppName
    }

    public interface Consts
    {
        string FMTID_SummaryInformation { get; }
    }

    public class ConstsClass : Consts
    {
        public string FMTID_SummaryInformation => SummaryInformation.FormatId;
    }

    public interface DocProperties
    {
        void BindToFile(string FileName);
        PropertySet GetPropertySet(string FMTID);
        void Release();
    }

    public class DocPropertiesClass : DocProperties
    {
        private string fileName;

        public void BindToFile(string FileName)
        {
            fileName = FileName;
        }

        // Throws where the file isn't a compound file or has no such property set.
        public PropertySet GetPropertySet(string FMTID)
        {
            if (!string.Equals(FMTID, SummaryInformation.FormatId, StringComparison.OrdinalIgnoreCase))
                throw new ArgumentException("Unknown property set " + FMTID);
            var properties = SummaryInformation.Read(fileName, out _);
            if (properties == null)
                throw new InvalidOperationException("The file has no summary information: " + fileName);
            return new PropertySet(properties);
        }

        public void Release()
        {
            fileName = null;
        }
    }

    public class PropertySet
    {
        private readonly Dictionary<int, object> properties;

        internal PropertySet(Dictionary<int, object> properties)
        {
            this.properties = properties;
        }

        // Null where the set doesn't hold the property.
        public object GetProperty(SummaryInfo id)
        {
            properties.TryGetValue((int)id, out object value);
            return value;
        }
    }
}
