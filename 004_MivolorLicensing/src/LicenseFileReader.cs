/*
 * Collects license records from attribute callbacks and answers expiry questions about them.
 * String callbacks fill a pending LicenseAttributes record and restart the log text. An int
 * "result" callback completes that record, stores a copy in the list and clears the pending one,
 * so each license's strings must arrive before its result. LicenseTypeUtils converts the
 * one-letter type codes. LibraryLicense wraps one record and treats 2001-01-01 as a date that
 * never expires.
 */
using System;
using System.Text;
using System.Collections.Generic;
using BSDKW;


namespace Mivolor.Licensing
{
    public class LicenseFileReader : BAttributesReceiver
    {
        #region private

        /// <summary>
        /// Pending record. The first string or result callback creates it, and each result callback
        /// sets it back to null.
        /// </summary>
        private LicenseAttributes _current;
        private List<LicenseAttributes> _licenceAttributesList;
        /// <summary>
        /// A new builder replaces this one whenever a record starts, so GetLog returns only the
        /// values of the latest record.
        /// </summary>
        private StringBuilder ReadValuesForLog = new StringBuilder();

        #endregion

        #region public

        /// <summary>
        /// Holds copies of completed records, in the order their result callbacks arrived.
        /// </summary>
        public List<LicenseAttributes> LicenceAttributesList
        {
            get { return _licenceAttributesList; }
        }

        public string GetLog()
        {
            return this.ReadValuesForLog.ToString();
        }

        #endregion

        #region public constructor

        public LicenseFileReader()
        {
            _licenceAttributesList = new List<LicenseAttributes>();
        }

        #endregion

        #region override methods

        #region override methods string
        /// <summary>
        /// Only single-element arrays are handled, and unknown names are logged but not stored. If
        /// a value cannot be parsed or mapped, the exception is swallowed. That property keeps its
        /// default, though the raw value is already in the log.
        /// </summary>
        public override void SetAttribute(string varname, string[] value)
        {
            try
            {
                if (value.Length == 1)
                {
                    if (_current == null)
                    {
                        _current = new LicenseAttributes();
                        this.ReadValuesForLog = new StringBuilder();
                        this.ReadValuesForLog.Append("Read License Attibutes:");
                    }

                    try
                    {
                        this.ReadValuesForLog.AppendFormat(" {0}:{1}", varname, value[0]);
                    }
                    catch (Exception)
                    {
                    }

                    switch (varname)
                    {
                        case "expiration-date":
                            // Needs an exact four-digit year, two-digit month and two-digit day
                            // separated by slashes, parsed with the invariant culture. Anything
                            // else throws, and the outer catch absorbs it.
                            _current.ExpirationDate = DateTime.ParseExact(value[0],
                                                                          "yyyy/MM/dd",
                                                                          new System.Globalization.
                                                                              CultureInfo(""));
                            break;

                        case "library-name":
                            _current.LibraryName = value[0];
                            break;

                        case "library-type":
                            // An unrecognised code throws NotSupportedException, which the outer
                            // catch absorbs, so LicenseType keeps its default.
                            _current.LicenseType = LicenseTypeUtils.StringToLicenseType(value[0]);
                            break;
                    }
                }
            }
            catch (Exception)
            {
            }
        }
        #endregion

        #region override methods double

        public override void SetAttribute(string varname, double[] value)
        {
        }

        #endregion

        #region override methods int

        /// <summary>
        /// A result with no earlier string callbacks still produces a record, with only
        /// LicenseResult set. An empty array throws at value[0], and nothing here catches it.
        /// </summary>
        public override void SetAttribute(string varname, int[] value)
        {
            if (varname == "result")
            {
                if (_current == null)
                {
                    _current = new LicenseAttributes();
                }
                _current.LicenseResult = (BLerror)value[0];
                // LicenseAttributes does not override Equals, so this check compares references.
                // The stored copy keeps later changes to _current out of the list.
                if (!_licenceAttributesList.Contains(_current))
                {
                    LicenseAttributes temp = new LicenseAttributes();
                    temp.ExpirationDate = _current.ExpirationDate;
                    temp.LibraryName = _current.LibraryName;
                    temp.LicenseType = _current.LicenseType;
                    temp.LicenseResult = _current.LicenseResult;
                    _licenceAttributesList.Add(temp);
                }
                // Clearing the record makes the next string callback start a new record and a new
                // log.
                _current = null;
            }
        }

        #endregion

        #region override methods byte

        public override void SetAttribute(string varname, byte[] value)
        {
        }

        #endregion

        #region override methods bool

        public override void SetAttribute(string varname, bool[] value)
        {
        }

        #endregion

        #endregion
    }


    /// <summary>
    /// APP_CODE gets 2 by implicit increment. The default value 0 has no name, so a record whose
    /// type was never read holds 0, and LibraryLicenseToString throws for it.
    /// </summary>
    public enum LicenseType { DOMAIN = 1, APP_CODE };
    public static class LicenseTypeUtils
    {
        public const string DOMAIN_CODE = "D";
        public const string APP_CODE = "A";

        public static String LibraryLicenseToString(LicenseType p_LicenseType)
        {
            switch (p_LicenseType)
            {
                case LicenseType.DOMAIN:
                    return DOMAIN_CODE;
                case LicenseType.APP_CODE:
                    return APP_CODE;
                default:
                    throw new NotSupportedException(p_LicenseType.ToString());

            }
        }

        /// <summary>
        /// The match is case-sensitive and must be exactly "D" or "A". A null argument also reaches
        /// the default case and throws.
        /// </summary>
        public static LicenseType StringToLicenseType(String p_LicenseType)
        {
            switch (p_LicenseType)
            {
                case DOMAIN_CODE:
                    return LicenseType.DOMAIN;
                case APP_CODE:
                    return LicenseType.APP_CODE;
                default:
                    throw new NotSupportedException(p_LicenseType);
            }
        }
    }

    public class LicenseAttributes
    {
        #region public

        /// <summary>
        /// The setters are internal, so only this assembly can fill a record.
        /// </summary>
        public DateTime ExpirationDate { get; internal set; }
        public string LibraryName { get; internal set; }
        public LicenseType LicenseType { get; internal set; }
        public BLerror LicenseResult { get; internal set; }

        #endregion
    }

    public class LibraryLicense
    {
        #region private

        private LicenseAttributes _licenseAttributes;

        #endregion

        public const String METADATA_RELATIVE_PATH = "\\metadata\\library_info.bdb";
        public BLerror LicenseResult { get { return _licenseAttributes.LicenseResult; } }

        /// <summary>
        /// The check compares exact ticks, so only midnight of 2001-01-01 counts as never expiring.
        /// Any time-of-day component makes it an ordinary date.
        /// </summary>
        public bool IsNeverExpired
        {
            get
            {

                DateTime neverExpired = new System.DateTime(2001, 01, 01);
                if (_licenseAttributes.ExpirationDate.Ticks == neverExpired.Ticks)
                {
                    return true;
                }
                return false;
            }

        }

        public LicenseAttributes LicenseAttribute
        {
            get
            {
                return _licenseAttributes;
            }
        }

        public bool WillLicenseExpireSoon
        {
            get
            {
                bool willLicenseExpireSoon = false;
                if (IsNeverExpired == false)
                {
                    // Days truncates toward zero. For example, 15 days and 3 hours ahead gives 15
                    // and counts as soon, while 16 days and 1 hour gives 16 and does not. A date
                    // already passed gives zero or less, which is false.
                    int diffDays = this._licenseAttributes.ExpirationDate.Subtract(DateTime.Now).Days;
                    if (diffDays > 0 && diffDays <= 15)
                    {
                        willLicenseExpireSoon = true;
                    }
                }
                return willLicenseExpireSoon;
            }
        }



        #region static private

        private DateTime centuryBegin = new DateTime(2001, 1, 1);
        public static DateTime oldLicenseExpires = new DateTime(2011, 8, 31);
        public static string LICENSE_EXTENSION = "*.bll";

        #endregion

        #region constructorpublic

        /// <summary>
        /// Stores the caller's reference, not a copy. A null argument is accepted here, but every
        /// property that reads the record will then throw.
        /// </summary>
        public LibraryLicense(LicenseAttributes p_LicenseAttributes)
        {
            try
            {
                _licenseAttributes = p_LicenseAttributes;
            }
            catch (Exception) { }
        }

        #endregion

        #region public

        /// <summary>
        /// The sentinel date returns false and hands back the sentinel itself. Otherwise the out
        /// date is rebuilt from ticks, which leaves its Kind Unspecified. Expiry needs a strictly
        /// later current time, so a current time exactly equal to the expiry date is not expired.
        /// </summary>
        public bool IsExpired(DateTime p_CurrentDateTime, out DateTime p_ExpireDate)
        {
            DateTime centuryBegin = new DateTime(2001, 1, 1);
            if (_licenseAttributes.ExpirationDate.Ticks == centuryBegin.Ticks)
            {
                p_ExpireDate = centuryBegin;
                return false;
            }

            else
            {
                p_ExpireDate = new System.DateTime(
                    _licenseAttributes.ExpirationDate.Ticks);
            }

            if (p_CurrentDateTime > p_ExpireDate)
            {
                return true;
            }

            return false;
        }
        #endregion
    }
}
