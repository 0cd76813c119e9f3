/*
 * Flat access record with names, a category string and nullable int settings for
 * HideFromAccessGroup, Sort, Hidden and System.
 */
namespace ValbeTra.Models.v1.Access
{
    public class AccessBase
    {
        public int Id { get; set; }

        public string Name { get; set; }

        public string DisplayName { get; set; }

        public int? HideFromAccessGroup { get; set; }

        public int? Sort { get; set; }

        public int? Hidden { get; set; }

        public int? System { get; set; }

        public string Category { get; set; }
    }
}
