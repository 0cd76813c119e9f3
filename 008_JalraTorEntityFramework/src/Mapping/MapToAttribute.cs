/*
 * Carries one model property's mapping options. Mapping rounds only when DecimalScale is over -1
 * and cuts only when MaxLength is over 0. An empty RegexPattern means no replacement, so the
 * defaults turn every option off.
 */
using System;

namespace JalraTor.EntityFramework.Mapping
{
    /// <summary>
    /// Names the entity property that a model property maps to, for Comparer and Mapping.
    /// </summary>
    [AttributeUsage(AttributeTargets.Property)]
    public class MapToAttribute : Attribute
    {
        public string Property { get; }
        public bool IsIdentity { get; }
        public string RegexPattern { get; }
        public string RegexReplaceWith { get; }
        public int DecimalScale { get; }
        public int MaxLength { get; }

        public MapToAttribute(string property, bool isIdentity = false, string regexPattern = "", string regexReplaceWith = "", int decimalScale = -1, int maxLength = -1)
        {
            Property = property;
            IsIdentity = isIdentity;
            RegexPattern = regexPattern;
            RegexReplaceWith = regexReplaceWith;
            DecimalScale = decimalScale;
            MaxLength = maxLength;
        }
    }
}
