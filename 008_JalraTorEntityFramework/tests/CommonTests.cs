/*
 * Tests MetaSetting.GetSetting and project string formatting on in-memory meta_setting lists.
 * GetSetting must return the first row of a name, read names with case, and give the default only
 * for a missing name or a null value. Parsing to the default's type must throw on bad text. The
 * project string tests cover the padded and cut format without dashes, the dashed default, and the
 * empty result when project0 is 0.
 */
using System;
using System.Collections.Generic;
using JalraTor.EntityFramework.Common;
using JalraTor.EntityFramework.Constants;
using JalraTor.EntityFramework.Extensions;
using Xunit;

namespace JalraTor.EntityFramework.Tests
{
    public class CommonTests
    {
        /// <summary>
        /// Keeps rows in the given order, so duplicate names test which row wins.
        /// </summary>
        static List<meta_setting> Settings(params (string property, string value)[] rows)
        {
            var list = new List<meta_setting>();
            foreach (var row in rows)
            {
                list.Add(new meta_setting { str_property = row.property, str_value = row.value });
            }
            return list;
        }

        [Fact]
        public void GetSetting_takes_the_first_row_and_the_default_only_for_missing_or_null()
        {
            // "a" appears twice to show the first wins. "empty" shows that "" is returned rather
            // than the default, and "null" shows that a null value falls back to it. "bad" cannot
            // parse as an int.
            var settings = Settings(("a", "first"), ("a", "second"), ("empty", ""), ("null", null), ("n", "12"), ("bad", "x"));

            Assert.Equal("first", MetaSetting.GetSetting(settings, "a", "def"));
            Assert.Equal("", MetaSetting.GetSetting(settings, "empty", "def"));
            Assert.Equal("def", MetaSetting.GetSetting(settings, "null", "def"));
            // Lookup is case-sensitive: "A" does not find "a".
            Assert.Equal("def", MetaSetting.GetSetting(settings, "A", "def"));
            Assert.Equal(12, MetaSetting.GetSetting(settings, "n", 3));
            Assert.Equal(3, MetaSetting.GetSetting(settings, "missing", 3));
            Assert.Throws<FormatException>(() => MetaSetting.GetSetting(settings, "bad", 3));
        }

        [Fact]
        public void SetProjectString_pads_and_cuts_the_parts_when_set_without_dash()
        {
            // Without dashes, project0 is padded to 4 digits (42 → 0042) or cut to its last 4
            // (12345 → 2345). Project1 is padded to 2 (7 → 07) and project2 is appended as is,
            // giving 0042073 and 2345073.
            var settings = Settings((MetaSettingProperty.PROJECT_FORMAT_WITHOUT_DASH, "1"), (MetaSettingProperty.PROJECT_FORMAT_0_LENGTH, "4"), (MetaSettingProperty.PROJECT_FORMAT_1_LENGTH, "2"));
            var workorder = new workorder { int_project0 = 42, int_project1 = 7, int_project2 = 3 };
            var project = new project { int_project0 = 12345, int_project1 = 7, int_project2 = 3 };

            workorder.SetProjectString(settings);
            project.SetProjectString(settings);

            Assert.Equal("0042073", workorder.str_project);
            Assert.Equal("2345073", project.str_project);
        }

        [Fact]
        public void Generate_uses_dashes_by_default_and_nothing_without_project0()
        {
            // The length setting does not pad in the dashed format: 42 stays 42 in 42-0-0.
            var settings = Settings((MetaSettingProperty.PROJECT_FORMAT_0_LENGTH, "4"));

            Assert.Equal("42-0-0", ProjectString.Generate(42, 0, 0, settings));
            Assert.Equal(string.Empty, ProjectString.Generate(0, 7, 3, settings));
        }
    }
}
