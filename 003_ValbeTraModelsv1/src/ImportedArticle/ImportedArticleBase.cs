/*
 * Holds an imported article with number, name, purchase price, company, NoDelete flag and Guidid.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedArticle
{
    public class ImportedArticleBase
    {
        public int Id { get; set; }
        public string No { get; set; }
        public decimal? PriceBuy { get; set; }
        public string Name { get; set; }
        public int? Company { get; set; }
        public int? NoDelete { get; set; }
        public Guid? Guidid { get; set; }
    }
}
