/*
 * Enumeration of named integers. Each member sets its number explicitly and the numbers skip, so
 * adding or reordering members leaves existing values unchanged.
 */
namespace CalraTo.Enums
{
    public enum CustomFieldType
    {
        InvoiceMarking = 1,
        OmvandByggmoms = 5,
        FakturaKommentar = 6,
        WorkingSite = 9,
        WorkorderDescription = 11,
        ProjectType = 13,
        RotFastighet = 14,
        RotPersonnummer = 15,
        City = 17,
        RotPrice = 19,
        OrderStart = 20,
        SkickaInstallationsprotokoll = 21,
        BV2Forkalkyl = 22,
        Affarsomrade = 24,
        DateStart = 26,
        SkiftB = 29,
        ContactName = 34,
        ContactEmail = 36,
        ContactPhone = 37
    }
}
