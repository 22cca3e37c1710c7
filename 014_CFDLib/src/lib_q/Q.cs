using System.Text.RegularExpressions;

namespace lib_q
{
    // Small parsing and input checks used by the Comercio Digital clients (cte_tim5, lib_wsV5, lib_rest2).
    public static class Q
    {
        /// <summary>Integer value of s; 0 when s is empty or not a number.</summary>
        public static int toi(string s)
        {
            int n;
            return int.TryParse((s ?? "").Trim(), out n) ? n : 0;
        }

        /// <summary>True when s is an optionally signed whole number.</summary>
        public static bool es_num(string s)
        {
            return s != null && Regex.IsMatch(s.Trim(), @"^-?\d+$");
        }

        /// <summary>True when s carries characters or words used to inject SQL.</summary>
        public static bool checkForSQLInjection(string s)
        {
            if (string.IsNullOrEmpty(s)) return false;
            return Regex.IsMatch(s, @"('|;|--|/\*|\*/|\bxp_|\b(select|insert|update|delete|drop|exec|union)\b)", RegexOptions.IgnoreCase);
        }
    }
}
