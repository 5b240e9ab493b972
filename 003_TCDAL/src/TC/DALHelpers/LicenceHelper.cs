/*
 * Checks and builds licence keys that pack an organisation code, an MMYY expiry and a two-letter
 * product code into one 14-character string. VerifyLicenceKey loads all keys through LicenceMGR,
 * picks the row whose product code matches, and stores that row's organisation code and key on the
 * instance. It then calls VerifyLoadedLicenceKey, which decodes the key with OriginalChar, splits
 * it into fields and checks them against the stored values and a checksum. It then sets
 * ExpiryDate, IsDateExpired and at most one product flag. CreateLicencekey goes the other way,
 * encoding the stored fields with MapChar. The private fields are shared by every method, so they
 * must be filled before any of them is called.
 */
using System;
using System.Linq;
using System.Reflection;
using System.Globalization;
using TC.DAL.Exceptions;
using TC.DAL.DataMGT;
using System.Web;
using Microsoft.VisualBasic;

namespace TC.DALHelpers
{
    public class LicenceHelper
    {

        #region Members
        /// <summary>
        /// Product code that the decoded key must contain; VerifyLicenceKey sets it from its
        /// argument.
        /// </summary>
        private string mProduct;
        private string mOrganisationCode;
        /// <summary>
        /// Four-digit MMYY text; VerifyLoadedLicenceKey overwrites it only when the key's fields
        /// match.
        /// </summary>
        private string mExpiry;
        private string mLicenceKey;
        /// <summary>
        /// Last minute of the expiry month, set only by VerifyLoadedLicenceKey; there is no setter.
        /// </summary>
        private DateTime mExpiryDate;

        /// <summary>
        /// Each product flag is reset to false at the start of every verification. A flag becomes
        /// true only for a valid, unexpired key with the matching product segment; note that "LP"
        /// sets IL_LicenceOk.
        /// </summary>
        public Boolean IL_LicenceOk { get; set; }
        public Boolean MB_LicenceOk { get; set; }
        public Boolean DL_LicenceOk { get; set; }
        public Boolean OP_LicenceOk { get; set; }
        public Boolean VA_LicenceOK { get; set; }
        public Boolean EM_LicenceOK { get; set; }
        /// <summary>
        /// True when a key decoded correctly but its expiry is earlier than the local clock.
        /// </summary>
        public Boolean IsDateExpired { get; set; }

        public LicenceHelper()
        {

        }
        #endregion

        /// <summary>
        /// Parses with NumberStyles.Any and the invariant culture, so signs, decimal points and
        /// thousands separators also count as numeric. A null argument becomes an empty string and
        /// gives false.
        /// </summary>
        public static bool IsNumeric(object Expression)
        {
            double retNum;
            return Double.TryParse(Convert.ToString(Expression), System.Globalization.NumberStyles.Any, System.Globalization.NumberFormatInfo.InvariantInfo, out retNum);
        }

        #region Properties

        public string Product
        {

            get { return mProduct; }
            set { mProduct = value; }
        }
        public string OrganisationCode
        {
            get { return mOrganisationCode; }
            set { mOrganisationCode = value; }
        }
        public string Expiry
        {
            get { return mExpiry; }
            set { mExpiry = value; }
        }
        public string LicenceKey
        {
            get { return mLicenceKey; }
            set { mLicenceKey = value; }
        }
        public DateTime ExpiryDate
        {
            get { return mExpiryDate; }
        }

        #endregion
        #region Create Licence

        /// <summary>
        /// The primaryLicencekey argument is a product code matched against each row's ProductCode,
        /// not a key. useIndividual chooses between throwing and returning false when no row
        /// matches; a failed load always throws, carrying the DTO's friendly message.
        /// </summary>
        public Boolean VerifyLicenceKey(string connectionString, string primaryLicencekey, Boolean useIndividual = false)
        {


            var blnValidLicenseKey = true;
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new MissingDataException("VerifyLicenceKey: Missing Connection String parameter");
            }

            if (string.IsNullOrEmpty(primaryLicencekey))
            {
                throw new MissingDataException("VerifyLicenceKey: Missing Licence key parameter");
            }

            // Keeps the argument's original case, so the later product comparison in
            // VerifyLoadedLicenceKey is case-sensitive even though the row lookup below is not.
            this.mProduct = primaryLicencekey;

            //load licences keys
            var biz = new LicenceMGR(connectionString);

            var dto = biz.LoadLicenceKeys(); //load the licence keys


            if (dto.Success == true) {
                var blnMatched = false;
                // The first matching row wins; later rows with the same product code are ignored.
                foreach (var licenceKey in dto.licenceKeysList)
                {
                    if (licenceKey.ProductCode.ToUpper() == primaryLicencekey.ToUpper())
                    {
                        this.OrganisationCode = licenceKey.OrgCode;
                        this.LicenceKey = licenceKey.LicenceKey;
                        blnMatched = true;
                        break;
                    }
                }
                //throw exception, no licence key found, shouldn't happen
                if (blnMatched == false)
                {
                    if (useIndividual == true)
                    {
                        throw new MissingDataException("VerifyLicenceKey: Missing Licence Key (" + primaryLicencekey + ")");
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            else
            {
                throw new MissingDataException("Error retrieving LicienceKeys (" + dto.FriendlyMsg + ")");
            }
        

            // The fields stored above are now checked by decoding the key itself.
            return VerifyLoadedLicenceKey();
        }

        /// <summary>
        /// Checks LicenceKey, as loaded by VerifyLicenceKey, against Product and OrganisationCode,
        /// and sets the product flags, ExpiryDate and IsDateExpired.
        /// </summary>
        public Boolean VerifyLoadedLicenceKey()
        {
            var blnValidLicenseKey = true;

            #region verify licence key
            
            // Any exception here gives false, with every flag still at its reset value. Examples
            // are a null key, a decoded expiry shorter than four characters, or a month outside 1
            // to 12.
            try
            {
                this.IL_LicenceOk = false;
                this.MB_LicenceOk = false;
                this.DL_LicenceOk = false;
                this.OP_LicenceOk = false;
                this.VA_LicenceOK = false;
                this.EM_LicenceOK = false;
                this.IsDateExpired = false;               

                #region Verify User's licencekey            

                int KeyIncrement = 0;
                string ProcessedOrgCode = "";
                string ProcessedProduct = "";
                string ProcessedExpiry = "";
                string LicenceKeyToCheck = "";
                string CheckSum = "";
                string OriginalKey = this.mLicenceKey;

                // OriginalChar returns an empty string for a character outside its table, so an
                // unknown character is dropped and every later position shifts left.
                foreach (char IncomingChar in OriginalKey)
                {
                    LicenceKeyToCheck += OriginalChar(IncomingChar.ToString());
                }

                OriginalKey = LicenceKeyToCheck;

                // Position layout, mirroring CreateLicencekey: positions 0, 1, 4, 5, 9 and 10 hold
                // the organisation code; 2, 6, 8 and 11 hold the expiry; 3 and 7 hold the product;
                // 12 and 13 hold the checksum. Characters past position 13 are ignored.
                foreach (char IncomingChar in OriginalKey)
                {
                    if (KeyIncrement == 0) { ProcessedOrgCode += IncomingChar.ToString(); }
                    if (KeyIncrement == 1) { ProcessedOrgCode += IncomingChar.ToString(); }
                    if (KeyIncrement == 2) { ProcessedExpiry += IncomingChar.ToString(); }
                    if (KeyIncrement == 3) { ProcessedProduct += IncomingChar.ToString(); }
                    if (KeyIncrement == 4) { ProcessedOrgCode += IncomingChar.ToString(); }
                    if (KeyIncrement == 5) { ProcessedOrgCode += IncomingChar.ToString(); }
                    if (KeyIncrement == 6) { ProcessedExpiry += IncomingChar.ToString(); }
                    if (KeyIncrement == 7) { ProcessedProduct += IncomingChar.ToString(); }
                    if (KeyIncrement == 8) { ProcessedExpiry += IncomingChar.ToString(); }
                    if (KeyIncrement == 9) { ProcessedOrgCode += IncomingChar.ToString(); }
                    if (KeyIncrement == 10) { ProcessedOrgCode += IncomingChar.ToString(); }
                    if (KeyIncrement == 11) { ProcessedExpiry += IncomingChar.ToString(); }
                    if (KeyIncrement == 12) { CheckSum += IncomingChar.ToString(); }
                    if (KeyIncrement == 13) { CheckSum += IncomingChar.ToString(); }

                    KeyIncrement += 1;
                }
                
                // These are exact, case-sensitive string comparisons against the values loaded by
                // VerifyLicenceKey.
                if (ProcessedProduct != mProduct) { blnValidLicenseKey = false; }
                if (ProcessedOrgCode != this.mOrganisationCode) { blnValidLicenseKey = false; }
                if (IsNumeric(ProcessedExpiry) == false) { blnValidLicenseKey = false; }

                if (blnValidLicenseKey == true)
                {
                    // The expiry is read as MMYY with the century fixed at 20. The day is the
                    // month's last day, and DaysInMonth always gives 28 to 31, so it fits the
                    // two-digit "dd". With time 23:59, a key stays valid through its whole expiry
                    // month.
                    string sMonth = ProcessedExpiry.Substring(0, 2);
                    string sYear = "20" + ProcessedExpiry.Substring(2, 2);
                    int sDay = DateTime.DaysInMonth(Convert.ToInt32(sYear), Convert.ToInt32(sMonth));
                    DateTime dtExpiry = DateTime.ParseExact(sYear + sMonth + sDay.ToString() + "2359", "yyyyMMddHHmm", null);

                    this.mExpiryDate = dtExpiry;
                    this.mExpiry = ProcessedExpiry;

                    //check if licence is expired
                    if (DateTime.Now > dtExpiry)
                    {
                        this.IsDateExpired = true;
                    }
                }
                // The checksum is the sum of the character codes of the first 12 decoded
                // characters. Its last two decimal digits must equal the two checksum characters;
                // for example, a total of 1234 must match "34".
                if (blnValidLicenseKey == true)
                {
                    int KeyTotal = 0;

                    LicenceKeyToCheck = OriginalKey.Substring(0, 12);

                    foreach (char IncomingChar in LicenceKeyToCheck)
                    {
                        // For the digits and upper-case letters the tables produce, Asc gives the
                        // ASCII code.
                        KeyTotal += Strings.Asc(IncomingChar);
                    }

                    if (CheckSum.ToString() == Strings.Mid(KeyTotal.ToString(), Strings.Len(KeyTotal.ToString()) - 1, 2).ToString() && blnValidLicenseKey == true)
                    {
                        blnValidLicenseKey = true;
                    }
                    else
                    {
                        blnValidLicenseKey = false;
                    }
                }

                // An expired but well-formed key still makes the method return true; only the
                // product flags stay false, so callers must also read IsDateExpired or the flags.
                if (blnValidLicenseKey == true && this.IsDateExpired == false)
                {
                    if (ProcessedProduct == "VA") { this.VA_LicenceOK = true; }
                    if (ProcessedProduct == "EM") { this.EM_LicenceOK = true; }
                    if (ProcessedProduct == "OP") { this.OP_LicenceOk = true; }
                    if (ProcessedProduct == "DL") { this.DL_LicenceOk = true; }
                    if (ProcessedProduct == "MB") { this.MB_LicenceOk = true; }
                    if (ProcessedProduct == "LP") { this.IL_LicenceOk = true; }
                }

                #endregion
            }
            catch (Exception)
            {
                blnValidLicenseKey = false;
            }
            #endregion

            return blnValidLicenseKey;
        }

        /// <summary>
        /// Interleaves six organisation-code characters, four expiry characters and two product
        /// characters into 12, in the layout VerifyLoadedLicenceKey reads. Each one is encoded with
        /// MapChar, and the two encoded checksum digits are appended. Mid returns an empty string
        /// past a field's end, so short fields give a shorter key.
        /// </summary>
        public string CreateLicencekey()
        {
            string NewLicensceKey = "";
            int Checksum = 0;

            string ToProcess = Strings.Mid(this.mOrganisationCode, 1, 1) +
                                                                                    Strings.Mid(this.mOrganisationCode, 2, 1) +
                                                                                    Strings.Mid(this.mExpiry, 1, 1) +
                                                                                    Strings.Mid(this.mProduct, 1, 1) +
                                                                                    Strings.Mid(this.mOrganisationCode, 3, 1) +
                                                                                    Strings.Mid(this.mOrganisationCode, 4, 1) +
                                                                                    Strings.Mid(this.mExpiry, 2, 1) +
                                                                                    Strings.Mid(this.mProduct, 2, 1) +
                                                                                    Strings.Mid(this.mExpiry, 3, 1) +
                                                                                    Strings.Mid(this.mOrganisationCode, 5, 1) +
                                                                                    Strings.Mid(this.mOrganisationCode, 6, 1) +
                                                                                    Strings.Mid(this.mExpiry, 4, 1);

            // The checksum sums the unencoded characters, which matches the verifier summing the
            // decoded ones.
            for (int CharPosition = 0; CharPosition < ToProcess.Length; CharPosition++)
            {
                char IncomingChar = ToProcess[CharPosition];
                NewLicensceKey += MapChar(IncomingChar.ToString());
                Checksum += Strings.Asc(IncomingChar);
                Console.Write(" " + Checksum.ToString());
            }

            // A sum with two or fewer digits is replaced by 11 before the digits are taken.
            if (Strings.Len(Checksum.ToString()) <= 2)
            {
                Checksum = 11;
            }

            // Check1 is the second-to-last digit of the sum and Check2 the last; for a sum of 857
            // they are 5 and 7, each passed through MapChar.
            string Check1 = MapChar(Strings.Mid(Checksum.ToString(), Strings.Len(Checksum.ToString()) - 1, 1).ToString());
            string Check2 = MapChar(Strings.Mid((Checksum.ToString()), Strings.Len(Checksum.ToString()), 1).ToString());
            NewLicensceKey += Check1 + Check2;

            return NewLicensceKey.ToString();
        }

        #region Support method - Map encoding Char to original or original to
        /// <summary>
        /// One-to-one substitution over digits and upper-case letters; any other input, including
        /// lower case, returns an empty string. The branches have distinct inputs, so at most one
        /// of them fires.
        /// </summary>
        private string MapChar(string OriginalChar)
        {
            string NewChar = "";

            if (OriginalChar == "1") { NewChar = "O"; }
            if (OriginalChar == "2") { NewChar = "D"; }
            if (OriginalChar == "3") { NewChar = "5"; }
            if (OriginalChar == "4") { NewChar = "I"; }
            if (OriginalChar == "5") { NewChar = "N"; }
            if (OriginalChar == "6") { NewChar = "9"; }
            if (OriginalChar == "7") { NewChar = "C"; }
            if (OriginalChar == "8") { NewChar = "W"; }
            if (OriginalChar == "9") { NewChar = "3"; }
            if (OriginalChar == "0") { NewChar = "L"; }
            if (OriginalChar == "A") { NewChar = "H"; }
            if (OriginalChar == "B") { NewChar = "M"; }
            if (OriginalChar == "C") { NewChar = "T"; }
            if (OriginalChar == "D") { NewChar = "B"; }
            if (OriginalChar == "E") { NewChar = "4"; }
            if (OriginalChar == "F") { NewChar = "J"; }
            if (OriginalChar == "G") { NewChar = "0"; }
            if (OriginalChar == "H") { NewChar = "E"; }
            if (OriginalChar == "I") { NewChar = "8"; }
            if (OriginalChar == "J") { NewChar = "X"; }
            if (OriginalChar == "K") { NewChar = "Q"; }
            if (OriginalChar == "L") { NewChar = "7"; }
            if (OriginalChar == "M") { NewChar = "Y"; }
            if (OriginalChar == "N") { NewChar = "S"; }
            if (OriginalChar == "O") { NewChar = "1"; }
            if (OriginalChar == "P") { NewChar = "F"; }
            if (OriginalChar == "Q") { NewChar = "R"; }
            if (OriginalChar == "R") { NewChar = "K"; }
            if (OriginalChar == "S") { NewChar = "V"; }
            if (OriginalChar == "T") { NewChar = "A"; }
            if (OriginalChar == "U") { NewChar = "Z"; }
            if (OriginalChar == "V") { NewChar = "P"; }
            if (OriginalChar == "W") { NewChar = "6"; }
            if (OriginalChar == "X") { NewChar = "U"; }
            if (OriginalChar == "Y") { NewChar = "2"; }
            if (OriginalChar == "Z") { NewChar = "G"; }

            return NewChar;
        }

        /// <summary>
        /// Reverse of MapChar, so OriginalChar(MapChar(c)) returns c for every digit and upper-case
        /// letter; any other input returns an empty string.
        /// </summary>
        private string OriginalChar(string MapChar)
        {
            string NewChar = "";

            if (MapChar == "O") { NewChar = "1"; }
            if (MapChar == "D") { NewChar = "2"; }
            if (MapChar == "5") { NewChar = "3"; }
            if (MapChar == "I") { NewChar = "4"; }
            if (MapChar == "N") { NewChar = "5"; }
            if (MapChar == "9") { NewChar = "6"; }
            if (MapChar == "C") { NewChar = "7"; }
            if (MapChar == "W") { NewChar = "8"; }
            if (MapChar == "3") { NewChar = "9"; }
            if (MapChar == "L") { NewChar = "0"; }
            if (MapChar == "H") { NewChar = "A"; }
            if (MapChar == "M") { NewChar = "B"; }
            if (MapChar == "T") { NewChar = "C"; }
            if (MapChar == "B") { NewChar = "D"; }
            if (MapChar == "4") { NewChar = "E"; }
            if (MapChar == "J") { NewChar = "F"; }
            if (MapChar == "0") { NewChar = "G"; }
            if (MapChar == "E") { NewChar = "H"; }
            if (MapChar == "8") { NewChar = "I"; }
            if (MapChar == "X") { NewChar = "J"; }
            if (MapChar == "Q") { NewChar = "K"; }
            if (MapChar == "7") { NewChar = "L"; }
            if (MapChar == "Y") { NewChar = "M"; }
            if (MapChar == "S") { NewChar = "N"; }
            if (MapChar == "1") { NewChar = "O"; }
            if (MapChar == "F") { NewChar = "P"; }
            if (MapChar == "R") { NewChar = "Q"; }
            if (MapChar == "K") { NewChar = "R"; }
            if (MapChar == "V") { NewChar = "S"; }
            if (MapChar == "A") { NewChar = "T"; }
            if (MapChar == "Z") { NewChar = "U"; }
            if (MapChar == "P") { NewChar = "V"; }
            if (MapChar == "6") { NewChar = "W"; }
            if (MapChar == "U") { NewChar = "X"; }
            if (MapChar == "2") { NewChar = "Y"; }
            if (MapChar == "G") { NewChar = "Z"; }

            return NewChar;
        }
        #endregion
        #endregion        
    }
}
