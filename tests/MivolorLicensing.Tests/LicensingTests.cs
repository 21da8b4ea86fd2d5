/*
 * Tests a reader that collects name/value attributes into one licence record per trailing "result"
 * attribute, and a licence wrapper that judges expiry from such a record. The Read helper is
 * shared by both test classes: it feeds the pairs, closes the record with a result and returns the
 * newest record. The tests pin date and type parsing, defaults on malformed values, the log
 * contents, the expiry boundaries, the "expires soon" window and the outcome of a real SDK
 * licence-file call.
 */
using System;
using System.IO;
using BSDKW;
using Mivolor.Licensing;
using Xunit;

namespace MivolorLicensing.Tests
{
    public class LicenseFileReaderTests
    {
        // Feeds one licence record to the receiver the way the SDK reports it: string attributes, then "result".
        internal static LicenseAttributes Read(LicenseFileReader reader, int result, params string[] nameValuePairs)
        {
            // Pairs are read two at a time, so an odd-length argument list throws at
            // nameValuePairs[i + 1].
            for (int i = 0; i < nameValuePairs.Length; i += 2)
            {
                reader.SetAttribute(nameValuePairs[i], new[] { nameValuePairs[i + 1] });
            }
            // The result goes in as an int array rather than a string array, and it is what closes
            // the record, so the list grows by one per call.
            reader.SetAttribute("result", new[] { result });
            return reader.LicenceAttributesList[reader.LicenceAttributesList.Count - 1];
        }

        [Fact]
        public void EachResultClosesTheRecordTheStringAttributesOpened()
        {
            var reader = new LicenseFileReader();
            // As the assertions below show, "D" maps to DOMAIN and "A" maps to APP_CODE.
            Read(reader, (int)BLerror.BL_OK, "library-name", "Budapest", "expiration-date", "2012/03/31", "library-type", "D");
            Read(reader, (int)BLerror.BL_LICENSE_REFUSED, "library-name", "Pest", "library-type", "A");

            Assert.Equal(2, reader.LicenceAttributesList.Count);
            LicenseAttributes first = reader.LicenceAttributesList[0], second = reader.LicenceAttributesList[1];
            Assert.Equal(("Budapest", new DateTime(2012, 3, 31), LicenseType.DOMAIN, BLerror.BL_OK),
                         (first.LibraryName, first.ExpirationDate, first.LicenseType, first.LicenseResult));
            // The second record sets no expiration date and keeps the default, so values from the
            // first record do not carry over.
            Assert.Equal(("Pest", default(DateTime), LicenseType.APP_CODE, BLerror.BL_LICENSE_REFUSED),
                         (second.LibraryName, second.ExpirationDate, second.LicenseType, second.LicenseResult));
        }

        [Theory]
        [InlineData("expiration-date", "31.03.2012")]
        [InlineData("expiration-date", "2012-03-31")]
        [InlineData("library-type", "X")]
        public void AMalformedValueKeepsTheDefaultAndTheRestOfTheRecord(string name, string value)
        {
            // The date and type are set after the library name, so a bad value must not discard
            // the fields parsed before it.
            LicenseAttributes read = Read(new LicenseFileReader(), 0, "library-name", "Buda", name, value);

            Assert.Equal("Buda", read.LibraryName);
            // Only the "yyyy/MM/dd" form parses; the dotted and dashed forms leave the default
            // date.
            Assert.Equal(default(DateTime), read.ExpirationDate);
            Assert.Equal((LicenseType)0, read.LicenseType);
        }

        [Fact]
        public void GetLogShowsTheLatestRecordOnly()
        {
            var reader = new LicenseFileReader();
            Read(reader, 0, "library-name", "Buda");
            Read(reader, 0, "library-name", "Pest", "library-type", "A");

            // Only the "Pest" record is logged, with its attributes in the order they were fed.
            Assert.Equal("Read License Attibutes: library-name:Pest library-type:A", reader.GetLog());
        }
    }

    public class LibraryLicenseTests
    {
        private static LibraryLicense License(string expirationDate)
        {
            return new LibraryLicense(LicenseFileReaderTests.Read(new LicenseFileReader(), 0, "expiration-date", expirationDate));
        }

        [Fact]
        public void TheCenturyBeginNeverExpires()
        {
            // This date is treated as the never-expires marker, yet IsExpired still reports it
            // through the out value.
            LibraryLicense license = License("2001/01/01");

            Assert.True(license.IsNeverExpired);
            Assert.False(license.IsExpired(DateTime.MaxValue, out DateTime expires));
            Assert.Equal(new DateTime(2001, 1, 1), expires);
            Assert.False(license.WillLicenseExpireSoon);
        }

        [Fact]
        public void ExpiryIsStrictAtTheExactInstant()
        {
            LibraryLicense license = License("2012/03/31");

            Assert.False(license.IsNeverExpired);
            // An instant equal to the expiry is not expired; one tick later it is.
            Assert.False(license.IsExpired(new DateTime(2012, 3, 31), out DateTime expires));
            Assert.Equal(new DateTime(2012, 3, 31), expires);
            Assert.True(license.IsExpired(new DateTime(2012, 3, 31).AddTicks(1), out expires));
        }

        // A date is midnight, so a licence expiring in n calendar days is n-1 whole days (and a part) away.
        [Theory]
        [InlineData(-3, false)]
        [InlineData(1, false)]
        [InlineData(2, true)]
        [InlineData(16, true)]
        [InlineData(17, false)]
        public void ExpiresSoonFromOneToFifteenWholeDays(int calendarDays, bool soon)
        {
            // Quoting the slashes keeps them literal under any culture's date separator. For 2
            // days: midnight two days ahead is one whole day plus part of today away, so the
            // licence is soon; for 17 days, 16 whole days away, it is not.
            string date = DateTime.Today.AddDays(calendarDays).ToString("yyyy'/'MM'/'dd");

            Assert.Equal(soon, License(date).WillLicenseExpireSoon);
        }

        [Fact]
        public void TheSdkRefusesEveryLicenceFile()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "library-name=Buda\nexpiration-date=2001/01/01\n");
            var reader = new LicenseFileReader();
            try
            {
                // Clearing first means the reader should see exactly one record, the one
                // Assert.Single expects.
                BSDK.ClearAllLicenses();
                BLerror result = BSDK.AddLicenseFile(file, reader);

                Assert.NotEqual(BLerror.BL_OK, result);
                // The result recorded through the reader must match the value AddLicenseFile
                // returned.
                Assert.Equal(result, new LibraryLicense(Assert.Single(reader.LicenceAttributesList)).LicenseResult);
            }
            finally
            {
                // Deleting in finally removes the temp file even when an assertion fails.
                File.Delete(file);
            }
        }
    }
}
