/*
 * Holds the str_property keys that name rows in the meta setting list, as passed to
 * MetaSetting.GetSetting.
 */
namespace JalraTor.EntityFramework.Constants
{
    public class MetaSettingProperty
    {
        /// <summary>
        /// In the compact form, ProjectString pads or cuts the first project part to this many
        /// digits.
        /// </summary>
        public const string PROJECT_FORMAT_0_LENGTH = "project_format_0_length";
        public const string PROJECT_FORMAT_1_LENGTH = "project_format_1_length";
        public const string PROJECT_FORMAT_2_SINGLE_SERIES = "project_format_2_single_series";
        public const string PROJECT_FORMAT_2_START_VALUE = "project_format_2_start_value";
        /// <summary>
        /// ProjectString reads this as a flag: on gives zero-padded parts with no dashes, off gives
        /// dash-separated parts.
        /// </summary>
        public const string PROJECT_FORMAT_WITHOUT_DASH = "project_format_without_dash";

        public const string DEFAULT_ARTICLE_CATEGORY = "default_article_category";
        public const string DEFAULT_ARTICLE_TYPE = "default_article_type";

        public const string FILEMANAGER_BASE_PATH = "filemanagerbasepath";

        public const string CUSTOMER_DEFAULT_PRICELIST = "customer_default_pricelist";

        public const string SYSTEM_ID = "systemid";

        public const string POSTMARK_API_KEY = "system_postmark_api_key";
    }
}
