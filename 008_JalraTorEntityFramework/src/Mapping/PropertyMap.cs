namespace JalraTor.EntityFramework.Mapping
{
    /// <summary>
    /// How one entity property pairs with one model property when comparing or copying. A scale
    /// or length of -1 means no rounding and no truncation.
    /// </summary>
    public class PropertyMap
    {
        public string DbObjectProperty { get; set; }
        public string ExternalObjectPropery { get; set; }
        public bool IsIdentity { get; set; }
        public string RegexPattern { get; set; }
        public string RegexReplaceWith { get; set; }
        public int DecimalScale { get; set; } = -1;
        public int MaxLength { get; set; } = -1;
    }
}
