/*
 * Formats a project number from up to three integer parts, reading meta settings to pick either a
 * dashed form or a compact form with zero-padded first two parts.
 */
using System.Collections.Generic;
using MelroroLibrary.Extensions;

namespace JalraTor.EntityFramework.Common
{
    public class ProjectString
    {
        public static string Generate(int project0, int project1, int project2, List<meta_setting> settings) 
        {

            //Project0 must not be 0, the rest is optional
            if (project0 == 0) return string.Empty;

            int project0Length = MetaSetting.GetSetting(settings, Constants.MetaSettingProperty.PROJECT_FORMAT_0_LENGTH, "0").ToInt(0);
            int project1Length = MetaSetting.GetSetting(settings, Constants.MetaSettingProperty.PROJECT_FORMAT_1_LENGTH, "0").ToInt(0);

            // This flag picks the compact form; when off, the parts are joined with dashes and
            // left unpadded, e.g. 12, 3, 45 gives "12-3-45".
            bool project1Without0 = MetaSetting.GetSetting(settings, Constants.MetaSettingProperty.PROJECT_FORMAT_WITHOUT_DASH, "0").ToBoolean();

            string project = string.Empty;

            string project0String = project0.ToString();
            string project1String = project1.ToString();
            string project2String = project2.ToString();

            if (project1Without0)
            {
                project = "{0}{1}{2}";

                #region Pad with 0s

                project0String = project0String.PadLeft(project0Length, '0');
                // Keeping only the last project0Length characters both pads and cuts: with length
                // 4, 12 becomes "0012" and 123456 becomes "3456"; with length 0 the part is empty.
                project0String = project0String.Substring(project0String.Length - project0Length);

                project1String = project1String.PadLeft(project1Length, '0');
                project1String = project1String.Substring(project1String.Length - project1Length);

                #endregion
            }
            else
            {
                project = "{0}-{1}-{2}";
            }

            return string.Format(project, project0String, project1String, project2String);
            
        }
    }
}
