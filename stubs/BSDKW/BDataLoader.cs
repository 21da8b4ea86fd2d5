// Stand-in for the imagery SDK BSDKW: the data loader. It records its data sources and lists the
// layers they offer from catalogue.txt, shipped beside this assembly.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace BSDKW
{
    public class AvailableData
    {
        public string Layer { get; internal set; }
    }

    public class BDataLoader
    {
        private const string ServerPrefix = "blomurbex3dserver:";
        private const string LibraryPrefix = "Blomlib:";

        private readonly List<string> _sources = new List<string>();

        // Where the stand-in's data is centred until a source says otherwise (Budapest).
        public double DefaultLongitude { get; } = 19.0402;
        public double DefaultLatitude { get; } = 47.4979;

        public IList<string> DataSources => _sources.AsReadOnly();

        public void ClearDataSources()
        {
            _sources.Clear();
        }

        /// <summary>
        /// The online server needs a non-empty token; a local library loads only where a
        /// licence for it was accepted, which the stand-in never does.
        /// </summary>
        public BLerror AddDataSource(DataSourceFlags flags, string source)
        {
            if (source == null)
            {
                return BLerror.BL_INVALID_ARGUMENT;
            }
            if (source.StartsWith(ServerPrefix, StringComparison.OrdinalIgnoreCase))
            {
                if (source.Substring(ServerPrefix.Length).Trim().Length == 0)
                {
                    return BLerror.BL_INVALID_ARGUMENT;
                }
            }
            else if (source.StartsWith(LibraryPrefix, StringComparison.OrdinalIgnoreCase))
            {
                return Directory.Exists(source.Substring(LibraryPrefix.Length)) ? BLerror.BL_LICENSE_REFUSED : BLerror.BL_FILE_NOT_FOUND;
            }
            else
            {
                return BLerror.BL_INVALID_ARGUMENT;
            }
            _sources.Add(source);
            return BLerror.BL_OK;
        }

        public void GetAvailableData(ref AvailableData[] data, BLdatatype type)
        {
            string catalogue = Path.Combine(Path.GetDirectoryName(typeof(BDataLoader).Assembly.Location), "catalogue.txt");
            var found = new List<AvailableData>();
            foreach (string line in File.ReadAllLines(catalogue))
            {
                string[] parts = line.Split('|');
                if (line.StartsWith("#") || parts.Length != 2)
                {
                    continue;
                }
                if (_sources.Any(s => s.StartsWith(parts[0] + ":", StringComparison.OrdinalIgnoreCase)))
                {
                    found.Add(new AvailableData { Layer = parts[1].Trim() });
                }
            }
            data = found.ToArray();
        }
    }
}
