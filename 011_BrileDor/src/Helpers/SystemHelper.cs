using System;
using System.Web;


namespace BrileDor.Helpers
{
    public static class SystemHelper
    {
        // Note - the encoded string uses characters that avoid URL issues with the two special trailing characters
        public static string _EncodedSTUDENTMODE = "b3ag16372j3hd6gc3z7h==";
        public static string _DecodedSTUDENTMODE = "STUDENTMODE";

        /// <summary>
        /// A match is any mode that starts with STUDENTMODE (ignoring case) or equals the encoded
        /// form (ignoring case). A null mode throws.
        /// </summary>
        public static bool IsStudentMode(string mode)
        {
            return mode.ToUpper().StartsWith(_DecodedSTUDENTMODE) || mode.ToUpper() == _EncodedSTUDENTMODE.ToUpper();
        }

        /// <summary>
        /// Both accepted forms are normalised to "STUDENTMODE". Any other mode passes through
        /// unchanged.
        /// </summary>
        public static string TransformStudentMode(string mode)
        {
            if (IsStudentMode(mode))
            {
                return _DecodedSTUDENTMODE;
            }
            else
            {
                return mode;
            }
        }
    }
}
