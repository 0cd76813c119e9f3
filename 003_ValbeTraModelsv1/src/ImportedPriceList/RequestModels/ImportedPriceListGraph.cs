/*
 * Adds no members to ImportedPriceListBase and only attaches the EntityName attribute with the
 * value imported_pricelist.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.ImportedPriceList;

namespace ValbeTra.Models.v1.ImportedPriceList.RequestModels
{
    [EntityName("imported_pricelist")]
    public class ImportedPriceListGraph : ImportedPriceListBase
    {
    }
}
