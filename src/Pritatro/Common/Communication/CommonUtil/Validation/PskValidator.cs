/*
 * Checks whether a string is an acceptable pre-shared key: non-empty uppercase hexadecimal whose
 * ToBch result has length 16.
 */
using System.Text.RegularExpressions;
using Pritatro.Common.Communication.CommonUtil.Extensions;

namespace Pritatro.Common.Communication.CommonUtil.Validation
{
    public static class PskValidator
    {
        /// <summary>
        /// Lowercase hex digits are rejected.
        /// </summary>
        private static readonly Regex Regex = new Regex(@"^[0-9A-F]+$");

        public static bool Valid(string input)
        {
            // Null becomes empty, which the regex rejects, so ToBch only ever sees matching hex.
            input = input ?? string.Empty;
            return Regex.IsMatch(input) && input.ToBch().Length == 16;
        }
    }
}
