/*
 * Builds the markup pieces for one grid action button: its class string, its link or mailto href,
 * its link target, and a pipe-joined value that identifies which button and row were used. LinkURL
 * and EmailURL read row values by reflection, using property names held in this object. A value
 * made by ButtonValue is turned back into a number by GetRowNumber. In LinkURL, a link taken from
 * a row column is screened by IsAllowedLink before it is emitted. Most settings are plain
 * properties that the grid fills before rendering.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
namespace SELDEVEX
{
    public class GridButton
    {
        // constructor
        public GridButton()
        {
        }
        // GridButton properties
        public enum buttonType
        {
            Popup,
            Link,
            Delete,
            Command,
            Export,
            SelectCommand,
            Add,
            Email
        }
        public enum commandName
        {
            Delete
        }
        public buttonType ButtonType { get; set; }
        public string CommandName { get; set; }
        public string URL { get; set; }
        public bool URLOpenInNewTab { get; set; }
        public bool UseExternalLink { get; set; } //Uses column to derive URL to link to
        public string UseExternalLinkColumnID { get; set; }
        public Dictionary<string, string> ExtraLinkParameters { get; set; }
        public string EncryptPassphrase { get; set; } = "CHANGE_ME_PASSPHRASE";
        /// <summary>
        /// Joins type, command and key with pipes, e.g. Delete with CommandName "Delete" and key
        /// "42" gives "Delete|Delete|42"; a null CommandName leaves an empty middle segment,
        /// "Delete||42".
        /// </summary>
        public string ButtonValue(string PrimaryKeyValue)
        {
            return (ButtonType.ToString() + "|" + CommandName + "|" + PrimaryKeyValue);
        }

        /// <summary>
        /// Defaults to true, so GetButtonClass adds the glyphicon classes unless a caller switches
        /// this off.
        /// </summary>
        private bool _HasGlyphicon = true;
        public bool HasGlyphicon
        {
            get { return _HasGlyphicon; }
            set { _HasGlyphicon = value; }
        }

        public string ButtonClass { get; set; } 
        public string ButtonStyle { get; set; }
        public string DisplayName { get; set; }
        public string ToolTip { get; set; }
        public string URLParameter { get; set; }
        /// <summary>
        /// Defaults to true, so a button is visible unless a caller hides it.
        /// </summary>
        private bool _IsVisible = true;
        public bool IsVisible
        {
            get { return _IsVisible; }
            set { _IsVisible = value; }
        }
        public string EmailSubject { get; set; }
        public string EmailBody { get; set; }
        public bool EncrpytRecordID { get; set; }

        /// <summary>
        /// Returns a ready-made href attribute; the internal branch builds a site URL with RecordID
        /// first, and the external branch uses the row's link column as the whole target.
        /// </summary>
        public string LinkURL(baseView row, string GridPrimaryKeyColumn, string URLParameter)
        {
            string lURLParemeter;
            if (!UseExternalLink)
            {
                // This reads the method argument URLParameter, which hides the property of the
                // same name; an empty argument makes the grid's primary key column the source of
                // RecordID.
                if (string.IsNullOrEmpty(URLParameter))
                {
                    lURLParemeter = GridPrimaryKeyColumn;
                }
                else
                {
                    lURLParemeter = URLParameter;
                }
                // The row must have a public property with this exact name and a non-null value,
                // otherwise GetProperty or ToString throws a NullReferenceException.
                string url = System.Web.HttpUtility.UrlEncode(
                    row.GetType().GetProperty(lURLParemeter).GetValue(row, null).ToString());

                // Encryption runs on the already URL-encoded text, so whatever reads RecordID must
                // decrypt before URL-decoding.
                if(EncrpytRecordID)
                {
                    url = Encryption.Encrypt(url, EncryptPassphrase);
                }

                SELDEVEX.URLParameter[] lParameters;
                if (ExtraLinkParameters == null)
                {
                    lParameters = new SELDEVEX.URLParameter[1];
                }
                else
                {
                    // Slot 0 is kept for RecordID, so the array holds one more entry than there
                    // are extra parameters.
                    lParameters = new SELDEVEX.URLParameter[1 + ExtraLinkParameters.Count];
                }
                lParameters[0] = new SELDEVEX.URLParameter()
                {
                    ParameterName = "RecordID",
                    ParameterValue = url
                };

                // Extra parameters are written from slot 1 on, in the dictionary's enumeration
                // order.
                int i = 1;
                if (ExtraLinkParameters != null)
                {
                    foreach (KeyValuePair<string, string> p in ExtraLinkParameters)
                    {
                        lParameters[i] = new SELDEVEX.URLParameter()
                        {
                            ParameterName = p.Key,
                            ParameterValue = p.Value
                        };
                        i++;
                    }
                }

                // The base URL and the relative URL property are joined as plain strings, and the
                // result follows "href=" without quotes.
                return "href=" + SELDEVEX.URLHelper.AddParameter(
                    SELDEVEX.URLHelper.GetBaseUrl() + URL,
                    lParameters);
            }
            else
            {
                //using external link so get column value from row
                if (row.GetType().GetProperty(UseExternalLinkColumnID).GetValue(row, null) != null)
                {
                    // The value of the external link column is used as the whole link, quoted and
                    // attribute encoded.
                    string lLink = row.GetType().GetProperty(UseExternalLinkColumnID).GetValue(row, null).ToString();
                    // A rejected link also yields an empty string rather than an href.
                    if (!IsAllowedLink(lLink))
                    {
                        return string.Empty;
                    }
                    return "href=\"" + System.Web.HttpUtility.HtmlAttributeEncode(lLink) + "\"";
                }
                else
                {
                    return string.Empty;
                }


            }
        }


        /// <summary>
        /// A value counts as relative when it has no ':' or when '/', '?' or '#' comes before the
        /// first ':'. Only values whose first such character is ':' must parse as an absolute URI
        /// with a scheme other than javascript, vbscript or data.
        /// </summary>
        private static bool IsAllowedLink(string value)
        {
            int lEnd = value.IndexOfAny(new[] { ':', '/', '?', '#' });
            // E.g. "Report/View?a=b:c" hits '/' first and passes; "mailto:x@y" hits ':' first and
            // goes on to the URI check.
            if (lEnd < 0 || value[lEnd] != ':')
            {
                return true;
            }
            Uri lUri;
            // Uri lowercases the scheme, so "JavaScript:..." is caught by these lowercase
            // comparisons too.
            return Uri.TryCreate(value.Trim(), UriKind.Absolute, out lUri) &&
                lUri.Scheme != "javascript" && lUri.Scheme != "vbscript" && lUri.Scheme != "data";
        }

        public string LinkTarget()
        {
            if (URLOpenInNewTab)
            {
                return "_blank";
            }
            else
            {
                return "_self";
            }
        }

        /// <summary>
        /// Strips the "type|command|" prefix and parses what is left, e.g. "Delete|Delete|42" gives
        /// 42; any other leftover text makes int.Parse throw a FormatException.
        /// </summary>
        public static int GetRowNumber(string ButtonValue, string ButtonType, string CommandName)
        {
            //ButtonValue will be in the form Delete|Command Name|RowNumbber
            //This method will extract out just RowNumber
            return int.Parse(ButtonValue.Replace(ButtonType.ToString() + "|" + CommandName + "|", ""));
        }

        //Style Modifiers
        public string GetButtonClass()
        {
            string lGlyphicon = ""; 
            // A ButtonClass that is set replaces the type-based glyph, but it is still only used
            // when HasGlyphicon is true.
            if (ButtonClass != null)
            {
                lGlyphicon = ButtonClass;
            }
            else
            {
                if (HasGlyphicon)
                {
                    // Only Delete, Popup and Link get a glyph; other types end up as "btn
                    // btn-primary glyphicon " with an empty glyph.
                    switch (ButtonType)
                    {
                        case buttonType.Delete:
                            lGlyphicon = "glyphicon-remove";
                            break;
                        case buttonType.Popup:
                            lGlyphicon = "glyphicon-option-horizontal";
                            break;
                        case buttonType.Link:
                            // This value already includes "glyphicon", so a Link button's class
                            // reads "btn btn-primary glyphicon glyphicon glyphicon-link".
                            lGlyphicon = "glyphicon glyphicon-link";
                            break;
                        default:
                            break;
                    }
                }

            }

            if (HasGlyphicon)
            {
                return "btn btn-primary glyphicon " + lGlyphicon;
            }
            else
            {
                // With HasGlyphicon off, ButtonClass and the type are ignored and only the base
                // button classes are returned.
                return "btn btn-primary ";
            }
        }

        /// <summary>
        /// The row type must expose Forenames and EmailAddress with non-null values, or reflection
        /// or ToString throws; the mailto text is attribute-encoded and quoted.
        /// </summary>
        public string EmailURL(SELDEVEX.baseView row)
        {
            return "href=\"" + System.Web.HttpUtility.HtmlAttributeEncode(SELDEVEX.Email.MailTo(
                row.GetType().GetProperty("Forenames").GetValue(row, null).ToString(),
                row.GetType().GetProperty("EmailAddress").GetValue(row, null).ToString(),
                EmailSubject,
                EmailBody)) + "\"";
        }

        /// <summary>
        /// True only when EmailAddress is non-null and its text is non-empty; a row type without
        /// that property throws.
        /// </summary>
        public bool HasEmail(SELDEVEX.baseView row)
        {
            if (row.GetType().GetProperty("EmailAddress").GetValue(row, null) != null &&
                    !string.IsNullOrEmpty(row.GetType().GetProperty("EmailAddress").GetValue(row, null).ToString()))
            {
                return true;
            }
            else
            {
                return false;
            }
        }


    }
}
