using System;
using System.Collections.Generic;
using System.Reflection;
using TC.DAL.DataMGT;
using TC.DAL.Exceptions;
using TC.DAL.Extensions;
using TC.DAL.Helpers;
using TC.DALHelpers;
using Xunit;

namespace TCDAL.Tests
{
    public class DalTests
    {
        [Fact]
        public void LicenceCheckWithoutTheDatabaseThrowsTheProgramsMessage()
        {
            var ex = Assert.Throws<MissingDataException>(() => new LicenceHelper().VerifyLicenceKey("Server=127.0.0.1,1;Database=OneGrade;Connect Timeout=2", "OP"));
            // The message prefix is matched exactly as the library spells it.
            Assert.StartsWith("Error retrieving LicienceKeys", ex.Message);
        }

        [Fact]
        public void CustomReportQueryThatFailsThrowsRatherThanReturningNoRows()
        {
            var reports = new POCCustomReports("test", "Server=127.0.0.1,1;Database=OneGrade;Connect Timeout=2");
            // A failed query must throw rather than return an empty result.
            Assert.ThrowsAny<Exception>(() => reports.ExecuteSQL("SELECT 1"));
        }

        [Theory]
        [InlineData("NOTAKEY", "VA")]
        [InlineData("NOT A LICENCE KEY", "XX")]
        public void LicenceKeyIsRefused(string key, string product)
        {
            var helper = new LicenceHelper { LicenceKey = key, Product = product, OrganisationCode = "ABCDEF" };
            Assert.False(helper.VerifyLoadedLicenceKey());
            // A refused key leaves both product flags false.
            Assert.False(helper.VA_LicenceOK || helper.EM_LicenceOK);
        }

        [Theory]
        [InlineData("")]
        [InlineData("ENCRYPTED:")]
        [InlineData("encrypted:")]
        public void LegacyDecryptReadsEncryptOutput(string prefix)
        {
            // Decrypt accepts Encrypt's output bare or behind the prefix in either case.
            Assert.Equal("Pa55 word", LegacyEncryptDecrypt.Decrypt(prefix + LegacyEncryptDecrypt.Encrypt("Pa55 word")));
        }

        [Fact]
        public void LegacyDecryptOfGarbageIsEmpty()
        {
            // Text that is not valid base64 decrypts to an empty string instead of throwing.
            Assert.Equal("", LegacyEncryptDecrypt.Decrypt("ENCRYPTED:not base64!"));
        }

        [Fact]
        public void ControlPropertiesUpsertAndReadBack()
        {
            // Upsert on a null list starts a new one; setting maxValue again replaces its value in
            // place, so it stays first.
            var list = ControlPropertyJSON.Upsert(null, ControlPropertyJSON.Types.maxValue, 10);
            list = ControlPropertyJSON.Upsert(list, ControlPropertyJSON.Types.IsNewLine, true);
            list = ControlPropertyJSON.Upsert(list, ControlPropertyJSON.Types.maxValue, 256);
            // An entry with an unknown type is appended; FromJson drops it and reports its name in
            // undefinedTypes.
            string json = ControlPropertyJSON.ToStorageJson(list).Replace("]", ",{\"type\":\"noSuchType\",\"value\":1}]");

            var back = ControlPropertyJSON.FromJson(json, out List<string> undefinedTypes);

            Assert.Equal(2, back.Count);
            Assert.Equal(256, back[0].Value);
            Assert.Equal(true, back[1].Value);
            Assert.Equal(new[] { "noSuchType" }, undefinedTypes);
        }

        [Theory]
        [InlineData("AuditBy", true)]
        [InlineData("_Old2", true)]
        [InlineData("Audit By", false)]
        [InlineData("ID;--", false)]
        [InlineData("[AuditBy]", false)]
        [InlineData("2Field", false)]
        [InlineData(null, false)]
        public void AuditFilterFieldMustBeAnIdentifier(string field, bool safe)
        {
            // The guard is private and static, so it is called by reflection; the cases show that
            // letters, digits and underscores pass, while spaces, brackets, punctuation, a leading
            // digit and null fail.
            var guard = typeof(AuditTrailMGR).GetMethod("IsSafeIdentifier", BindingFlags.NonPublic | BindingFlags.Static);
            Assert.Equal(safe, guard.Invoke(null, new object[] { field }));
        }

        [Fact]
        public void DateStrings()
        {
            var d = new DateTime(2024, 3, 5, 14, 7, 9);
            Assert.Equal("05/03/2024", d.ToOnegradeDateString());
            Assert.Equal("05/03/2024", d.ToQuavaroDateString());
            Assert.Equal("05/03/2024 14:07:09", d.ToOnegradeDateTimeString());
            // DateTime.MinValue formats as an empty string in both formats.
            Assert.Equal("", DateTime.MinValue.ToOnegradeDateString());
            Assert.Equal("", DateTime.MinValue.ToOnegradeDateTimeString());
        }
    }
}
