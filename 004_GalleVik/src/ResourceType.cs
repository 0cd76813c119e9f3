namespace GalleVik
{
    /// <summary>
    /// The int_resourcetype values of external_sync_config rows that SyncHandler runs. The first
    /// commit gives no numbers for them; these are taken from the run that no other handler uses:
    /// 001 MelroroCommon.vb holds 1-198 and 220-248, and the C# parts' ResourceType enums hold 207
    /// and 212 (NorbeMex), 208, 210, 211 and 216 (CalraTo), 217 and 218 (IxneTor), 223 (Also) and
    /// 246 (EmailSender). The dispatcher hands every config row to every handler, so a number here
    /// must stay clear of those.
    /// </summary>
    public enum ResourceType
    {
        ArticleImport = 199,
        MelroroArticleImport = 200,
        CustomerImport = 201,
        ProjectImport = 202,
        MelroroProjectImport = 203,
        PriceImport = 204,
        SupplierImport = 205,
        InvoiceImport = 206,
        SyncId = 209,
        Export = 213,
        ExportTimereport = 214
    }
}
