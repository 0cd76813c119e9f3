/*
 * Settings for a single list column: the ListName it belongs to, its Header, Field and OrderBy
 * text, a width, CSS class and style, and several content strings.
 */
using System;

namespace ValbeTra.Models.v1.ListColumn
{
    public class ListColumnBase
    {
        public int Id { get; set; }

        public string ListName { get; set; }

        public string Header { get; set; }

        public string Field { get; set; }

        public string OrderBy { get; set; }

        public int? Width { get; set; }

        public string CSSClass { get; set; }

        public string CSSStyle { get; set; }

        public int? Sort { get; set; }

        public int? DefaultSort { get; set; }

        public int? Summary { get; set; }

        public string Access { get; set; }

        /// <summary>
        /// HideZero, FormatCurrency, HTMLOnly, Mobile and Web are nullable ints rather than bools,
        /// so null, 0 and any other number can all be stored.
        /// </summary>
        public int? HideZero { get; set; }

        public string TagContent { get; set; }

        public string CustomContent { get; set; }

        public int? FormatCurrency { get; set; }

        public int? HTMLOnly { get; set; }

        public DateTime? Created { get; set; }

        public DateTime? Modified { get; set; }

        public string PrintField { get; set; }

        public int? Mobile { get; set; }

        public int? Web { get; set; }

        public string TitleContent { get; set; }

        public string Parameters { get; set; }
    }
}
