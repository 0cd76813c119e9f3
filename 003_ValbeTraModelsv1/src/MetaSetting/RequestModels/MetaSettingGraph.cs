/*
 * Adds nothing to MetaSettingBase beyond the EntityName attribute, set to meta_setting.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.MetaSetting;

namespace ValbeTra.Models.v1.MetaSetting.RequestModels
{
    [EntityName("meta_setting")]
    public class MetaSettingGraph : MetaSettingBase
    {
    }
}
