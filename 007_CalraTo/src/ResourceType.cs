namespace CalraTo
{
    /// <summary>
    /// Resource type identification
    /// </summary>
    public enum ResourceType
    {
        /// <summary>
        /// Numeric values identify resources and must keep these numbers.
        /// </summary>
        ArticleImport = 208,
        ProjectAndOrderImport = 210,
        MelroroArticleImport = 211,
        CustomerImport = 216,      
    }
}
