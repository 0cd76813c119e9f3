/*
 * Tags the article type with the entity name "imported_article" and redeclares every base property
 * under the same name.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.ImportedArticle.RequestModels
{
    [EntityName("imported_article")]
    public class ImportedArticleGraph : ImportedArticleBase
    {
        /// <summary>
        /// These hide ImportedArticleBase's properties, so a value set through a base-typed
        /// reference is not seen through this type.
        /// </summary>
        public int Id { get; set; }
        public string No { get; set; }
        public decimal? PriceBuy { get; set; }
        public string Name { get; set; }
        public int? Company { get; set; }
        public int? NoDelete { get; set; }
        public Guid? Guidid { get; set; }
    }
}
