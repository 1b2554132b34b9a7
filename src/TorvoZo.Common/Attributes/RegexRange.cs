/*
 * Defines a range whose membership test matches string values against a regular expression
 * compiled once in the constructor, with the source pattern kept for equality, hashing and
 * display. Two ranges are equal when their patterns match ordinally and their regex options are
 * the same.
 */
using System;
using System.Collections.Generic;
using System.Text.RegularExpressions;

namespace TorvoZo.Common.Attributes
{
    [Serializable]
    public struct RegexRange<T> : IRange<T> where T : IComparable
    {
        private Regex regex;
        /// <summary>
        /// Kept beside the compiled regex because equality, hashing and GetDisplayRange all work on
        /// the raw pattern text.
        /// </summary>
        private string pattern;

        public RegexRange(string pattern)
        {
            this.regex = new Regex(pattern);
            this.pattern = pattern;
        }

        public RegexRange(string pattern, RegexOptions options)
        {
            regex = new Regex(pattern, options);
            this.pattern = pattern;
        }

        public bool Contains(T value)
        {
            // The value is boxed and cast to string, so any T other than string throws
            // InvalidCastException; a match anywhere counts, e.g. pattern "\d" contains "a1".
            IComparable comparable = value;
            return this.regex.Match((string)comparable).Success;
        }

        public bool IsRestricted(IRange<T> range)
        {
            return false;
        }

        public static bool operator ==(RegexRange<T> x, RegexRange<T> y)
        {
            return String.CompareOrdinal(x.pattern, y.pattern) == 0 && x.regex.Options == y.regex.Options;
        }

        public static bool operator !=(RegexRange<T> x, RegexRange<T> y)
        {
            return !(x == y);
        }

        public override bool Equals(object obj)
        {
            return obj is RegexRange<T> && this == (RegexRange<T>)obj;
        }

        public override int GetHashCode()
        {
            // Hashing only the pattern agrees with ==, since equal ranges always share a pattern;
            // ranges differing only in options simply collide.
            return this.pattern.GetHashCode();
        }

        public string[] GetDisplayRange()
        {
            return new string[] { this.pattern };
        }

        public IList<LocalizedText>[] GetLocalizedDisplayRange()
        {
            return null;
        }

        public RangeType RangeType
        {
            get { return Attributes.RangeType.RegularExpression; }
        }
    }
}
