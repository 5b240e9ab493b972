/*
 * Checks an encoded licence key against the expected product and organisation code and reports
 * Valid, Expired or Invalid. VerifyLicenceKey maps each key character back through OriginalChar,
 * then reads fixed positions for the organisation code, a MMYY expiry, the product and a two-digit
 * checksum over the first 12 decoded characters. Product, OrganisationCode and LicenceKey must be
 * set before the call, and a numeric expiry also fills ExpiryDate and Expiry. Any exception raised
 * along the way returns Invalid. MapChar holds the inverse table of OriginalChar.
 */
using System;
using System.Web;
using SELDEVEX;

public class LicenceKeyQuavaRo
{
    private string mProduct;
    private string mOrganisationCode;
    private string mExpiry;
    private string mLicenceKey;
    private DateTime mExpiryDate;
    private string mInvalidReasonText;

    public string Product
    {
        get
        {
            return mProduct;
        }
        set
        {
            mProduct = value;
        }
    }

    public string OrganisationCode
    {
        get
        {
            return mOrganisationCode;
        }
        set
        {
            mOrganisationCode = value;
        }
    }

    /// <summary>
    /// VerifyLicenceKey overwrites this with the four decoded expiry digits when they are numeric.
    /// </summary>
    public string Expiry
    {
        get
        {
            return mExpiry;
        }
        set
        {
            mExpiry = value;
        }
    }

    /// <summary>
    /// Holds the key in its mapped form. VerifyLicenceKey decodes it character by character with
    /// OriginalChar.
    /// </summary>
    public string LicenceKey
    {
        get
        {
            return mLicenceKey;
        }
        set
        {
            mLicenceKey = value;
        }
    }

    /// <summary>
    /// Keeps its default value until VerifyLicenceKey parses a numeric expiry. It is then the last
    /// minute of the expiry month.
    /// </summary>
    public DateTime ExpiryDate
    {
        get { return mExpiryDate; }
    }

    public string InvalidReasonText
    {
        get { return mInvalidReasonText; }
    }

    public SELDEVEX.LicenceKey.LicenceValidity VerifyLicenceKey()
    {
        try
        {
            // Initialise licence validity
            SELDEVEX.LicenceKey.LicenceValidity licenceValidity = SELDEVEX.LicenceKey.LicenceValidity.Invalid;
            int iCount = 0;
            string vProduct = "";
            string vExpiry = "";
            string vOrganisationCode = "";
            string vConvertedLicenceKey = "";
            string vChecksum = "";
            int vTempChecksum;
            string vChecksumStr;

            // Convert the ASCII characters back to the original characters.
            foreach (char c in mLicenceKey)
            {
                // A character missing from the table maps to an empty string, so it is dropped and
                // every later character moves one position left.
                vConvertedLicenceKey += OriginalChar(c.ToString());
            }

            // Positions 0, 1, 4, 5, 9 and 10 build the six-character organisation code, positions
            // 2, 6, 8 and 11 the four-digit expiry, 3 and 7 the product, and 12 and 13 the
            // checksum. Characters past 13 are ignored. A shorter decoded key leaves these parts
            // short, so the comparisons below fail or a substring throws.
            foreach (char c in vConvertedLicenceKey)
            {
                if (iCount == 0)
                    vOrganisationCode += c.ToString();

                if (iCount == 1)
                    vOrganisationCode += c.ToString();

                if (iCount == 2)
                    vExpiry += c.ToString();

                if (iCount == 3)
                    vProduct += c.ToString();

                if (iCount == 4)
                    vOrganisationCode += c.ToString();

                if (iCount == 5)
                    vOrganisationCode += c.ToString();

                if (iCount == 6)
                    vExpiry += c.ToString();

                if (iCount == 7)
                    vProduct += c.ToString();

                if (iCount == 8)
                    vExpiry += c.ToString();

                if (iCount == 9)
                    vOrganisationCode += c.ToString();

                if (iCount == 10)
                    vOrganisationCode += c.ToString();

                if (iCount == 11)
                    vExpiry += c.ToString();

                if (iCount == 12)
                    vChecksum += c.ToString();

                if (iCount == 13)
                    vChecksum += c.ToString();

                iCount++;
            }

            // Product and organisation mismatches return Invalid at once, before expiry or
            // checksum are looked at. Both comparisons are exact and case-sensitive.
            if (vProduct != mProduct)
            {
                return SELDEVEX.LicenceKey.LicenceValidity.Invalid;
            }

            if (vOrganisationCode != mOrganisationCode)
            {
                return SELDEVEX.LicenceKey.LicenceValidity.Invalid;
            }

            // A non-numeric expiry leaves the result Invalid, and the checksum step below can only
            // keep it there.
            if (!CodeLibrary.IsNumeric(vExpiry))
            {
                licenceValidity = SELDEVEX.LicenceKey.LicenceValidity.Invalid;
            }
            else
            {
                // The month comes from the first two digits and the year is "20" plus the last
                // two. A month outside 1 to 12 makes DaysInMonth throw, which ends in Invalid.
                string vMonth = vExpiry.Substring(0, 2);
                string vYear = "20" + vExpiry.Substring(2, 2);

                //Calculate the last day of the month
                int lastDay = DateTime.DaysInMonth(Convert.ToInt32(vYear), Convert.ToInt32(vMonth));
                
                //Set the expiryDateFull to the last day of the month
                DateTime expiryDateFull = DateTime.ParseExact(vYear + vMonth + lastDay.ToString() + "2359", "yyyyMMddHHmm", null);

                //Save the expiry date so that it can be fed out.
                mExpiryDate = expiryDateFull;

                //Save the licence string
                mExpiry = vExpiry;

                // The key counts as valid up to and including the last minute of its expiry month,
                // compared with local time.
                if (DateTime.Now > expiryDateFull)
                {
                    licenceValidity = SELDEVEX.LicenceKey.LicenceValidity.Expired;
                }
                else
                {
                    licenceValidity = SELDEVEX.LicenceKey.LicenceValidity.Valid;
                }
            }

            // Validate the checksum
            vTempChecksum = 0;

            // Sum the character codes of the first 12 characters to calculate the checksum
            vConvertedLicenceKey = vConvertedLicenceKey.Substring(0, 12);
            foreach (char c in vConvertedLicenceKey)
            {
                vTempChecksum = vTempChecksum + c;
            }

            // If checksum fails the licence is invalid
            vChecksumStr = vTempChecksum.ToString().Substring(vTempChecksum.ToString().Length - 2, 2).ToString();

            // A mismatch replaces Valid or Expired with Invalid, so the expiry result stands only
            // when the checksum matches.
            if (vChecksum.ToString() != vChecksumStr)
            {
                licenceValidity = SELDEVEX.LicenceKey.LicenceValidity.Invalid;
            }

            return licenceValidity;
        }
        catch (Exception)
        {
            // A null key, a key too short to decode or an impossible month all end here as
            // Invalid.
            return SELDEVEX.LicenceKey.LicenceValidity.Invalid;
        }
    }

    // Convert each normal character such as 1 to pseudo random string for distribution
    private string MapChar(string OriginalChar)
    {
        string MapChar = "";

        // The tests run one after another with no else, but at most one can match. A character
        // outside 0 to 9 and upper-case A to Z, including lower case, returns the empty string.
        if (OriginalChar == "1")
            MapChar = "O";

        if (OriginalChar == "2")
            MapChar = "D";

        if (OriginalChar == "3")
            MapChar = "5";

        if (OriginalChar == "4")
            MapChar = "I";

        if (OriginalChar == "5")
            MapChar = "N";

        if (OriginalChar == "6")
            MapChar = "9";

        if (OriginalChar == "7")
            MapChar = "C";

        if (OriginalChar == "8")
            MapChar = "W";

        if (OriginalChar == "9")
            MapChar = "3";

        if (OriginalChar == "0")
            MapChar = "L";

        if (OriginalChar == "A")
            MapChar = "H";

        if (OriginalChar == "B")
            MapChar = "M";

        if (OriginalChar == "C")
            MapChar = "T";

        if (OriginalChar == "D")
            MapChar = "B";

        if (OriginalChar == "E")
            MapChar = "4";

        if (OriginalChar == "F")
            MapChar = "J";

        if (OriginalChar == "G")
            MapChar = "0";

        if (OriginalChar == "H")
            MapChar = "E";

        if (OriginalChar == "I")
            MapChar = "8";

        if (OriginalChar == "J")
            MapChar = "X";

        if (OriginalChar == "K")
            MapChar = "Q";

        if (OriginalChar == "L")
            MapChar = "7";

        if (OriginalChar == "M")
            MapChar = "Y";

        if (OriginalChar == "N")
            MapChar = "S";

        if (OriginalChar == "O")
            MapChar = "1";

        if (OriginalChar == "P")
            MapChar = "F";

        if (OriginalChar == "Q")
            MapChar = "R";

        if (OriginalChar == "R")
            MapChar = "K";

        if (OriginalChar == "S")
            MapChar = "V";

        if (OriginalChar == "T")
            MapChar = "A";

        if (OriginalChar == "U")
            MapChar = "Z";

        if (OriginalChar == "V")
            MapChar = "P";

        if (OriginalChar == "W")
            MapChar = "6";

        if (OriginalChar == "X")
            MapChar = "U";

        if (OriginalChar == "Y")
            MapChar = "2";

        if (OriginalChar == "Z")
            MapChar = "G";

        return MapChar;
    }

    // Convert each pseudo random string back to its original character
    private string OriginalChar(string MapChar)
    {
        string OriginalChar = "";

        // Each pair here is the reverse of a pair in MapChar, and any other input returns the
        // empty string, which VerifyLicenceKey then drops from the decoded key.
        if (MapChar == "O")
            OriginalChar = "1";

        if (MapChar == "D")
            OriginalChar = "2";

        if (MapChar == "5")
            OriginalChar = "3";

        if (MapChar == "I")
            OriginalChar = "4";

        if (MapChar == "N")
            OriginalChar = "5";

        if (MapChar == "9")
            OriginalChar = "6";

        if (MapChar == "C")
            OriginalChar = "7";

        if (MapChar == "W")
            OriginalChar = "8";

        if (MapChar == "3")
            OriginalChar = "9";

        if (MapChar == "L")
            OriginalChar = "0";

        if (MapChar == "H")
            OriginalChar = "A";

        if (MapChar == "M")
            OriginalChar = "B";

        if (MapChar == "T")
            OriginalChar = "C";

        if (MapChar == "B")
            OriginalChar = "D";

        if (MapChar == "4")
            OriginalChar = "E";

        if (MapChar == "J")
            OriginalChar = "F";

        if (MapChar == "0")
            OriginalChar = "G";

        if (MapChar == "E")
            OriginalChar = "H";

        if (MapChar == "8")
            OriginalChar = "I";

        if (MapChar == "X")
            OriginalChar = "J";

        if (MapChar == "Q")
            OriginalChar = "K";

        if (MapChar == "7")
            OriginalChar = "L";

        if (MapChar == "Y")
            OriginalChar = "M";

        if (MapChar == "S")
            OriginalChar = "N";

        if (MapChar == "1")
            OriginalChar = "O";

        if (MapChar == "F")
            OriginalChar = "P";

        if (MapChar == "R")
            OriginalChar = "Q";

        if (MapChar == "K")
            OriginalChar = "R";

        if (MapChar == "V")
            OriginalChar = "S";

        if (MapChar == "A")
            OriginalChar = "T";

        if (MapChar == "Z")
            OriginalChar = "U";

        if (MapChar == "P")
            OriginalChar = "V";

        if (MapChar == "6")
            OriginalChar = "W";

        if (MapChar == "U")
            OriginalChar = "X";

        if (MapChar == "2")
            OriginalChar = "Y";

        if (MapChar == "G")
            OriginalChar = "Z";

        return OriginalChar;
    }
}
