// Stand-in for the imagery SDK BSDKW: the static API, its result codes and the licence verification.
// Licence verification always refuses: no licence file is ever accepted, whatever it holds.
using System;
using System.IO;

namespace BSDKW
{
    public enum BLerror
    {
        BL_OK = 0,
        BL_FILE_NOT_FOUND = 2,
        BL_LICENSE_REFUSED = 3,
        BL_INVALID_ARGUMENT = 4,
    }

    public enum DKAErrorCode
    {
        DKA_SUCCESS = 0,
    }

    [Flags]
    public enum DataSourceFlags
    {
        RegisteredUrl = 1,
    }

    public enum BLdatatype
    {
        BLayer = 0,
    }

    /// <summary>Callback sink: the SDK reports each attribute of a licence it reads.</summary>
    public abstract class BAttributesReceiver
    {
        public abstract void SetAttribute(string varname, string[] value);
        public abstract void SetAttribute(string varname, double[] value);
        public abstract void SetAttribute(string varname, int[] value);
        public abstract void SetAttribute(string varname, byte[] value);
        public abstract void SetAttribute(string varname, bool[] value);
    }

    /// <summary>Proxy callbacks the SDK asks when it goes online.</summary>
    public abstract class BProxySettings
    {
        public enum BLAuthenticationScheme
        {
            Basic = 0,
        }

        public abstract string GetProxyServer();
        public abstract string GetProxyAuthorization(BLAuthenticationScheme scheme, string realm);
    }

    public static class BSDK
    {
        public static BProxySettings ProxySettings { get; private set; }

        public static void Initialize(int a, int b, object c)
        {
        }

        public static void SetProxySettings(BProxySettings settings)
        {
            ProxySettings = settings;
        }

        public static void Release()
        {
            ProxySettings = null;
        }

        public static BDataLoader CreateNewDataLoader()
        {
            return new BDataLoader();
        }

        // No licence is ever accepted (see AddLicenseFile), so there is none to clear.
        public static void ClearAllLicenses()
        {
        }

        /// <summary>
        /// Verifies a licence file. The stand-in cannot verify a signature, so it refuses every
        /// licence: it reports the refusal to the receiver as the int attribute "result" and
        /// returns it. A missing file is reported as such.
        /// </summary>
        public static BLerror AddLicenseFile(string licenseFile, BAttributesReceiver receiver)
        {
            BLerror result = File.Exists(licenseFile) ? BLerror.BL_LICENSE_REFUSED : BLerror.BL_FILE_NOT_FOUND;
            if (receiver != null)
            {
                receiver.SetAttribute("result", new[] { (int)result });
            }
            return result;
        }
    }
}
