/*
 * Empty base type with no members for the imported currency entity.
 */
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedCurrency
{
    public class ImportedCurrencyBase
    {
    }
}
