/*
 * Looks up a setting by exact str_property match in a list of meta_setting rows and returns the
 * first match's str_value as text or as an int, or the supplied default when none matches or its
 * value is null.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace JalraTor.EntityFramework.Common
{
    public class MetaSetting
    {
     
        public static string GetSetting(List<meta_setting> metaSettingList, string setting, string strDefault) {
           string value = metaSettingList.FirstOrDefault(x => x.str_property == setting)?.str_value;
           return value ?? strDefault;
        }

        public static int GetSetting(List<meta_setting> metaSettingList, string setting, int intDefault)
        {
            string value = metaSettingList.FirstOrDefault(x => x.str_property == setting)?.str_value;
            // Non-numeric str_value text makes Convert.ToInt32 throw.
            return Convert.ToInt32(value ?? intDefault.ToString());
        }
    }
}
