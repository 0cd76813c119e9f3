/*
 * Adds no members to TimereportVoucherConditionBase and only tags it with the entity name
 * timereportvoucher_condition.
 */
using MelroroEnums.Document.v1;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.TimereportVoucherCondition.RequestModels
{
    [EntityName("timereportvoucher_condition")]
    public class TimereportVoucherConditionGraph : TimereportVoucherConditionBase
    {
    }
}
