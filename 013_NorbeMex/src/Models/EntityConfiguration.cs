/*
 * Display and mapping settings for one field of an entity table, including its alias, order,
 * colours, visibility, and the id and uid fields.
 */
using System;
using NorbeMex.Enums;

namespace NorbeMex.Models
{
    public class EntityConfiguration
    {
        public string TableName { get; set; }

        public string IdField { get; set; }

        public string ImagePath { get; set; }

        public string ImageNameField { get; set; }

        public string FieldName { get; set; }

        public string FieldAlias { get; set; }

        /// <summary>
        /// SequenceId holds the field's position as an integer.
        /// </summary>
        public int SequenceId { get; set; }

        public string FieldForeColor { get; set; }

        public string FieldBackColor { get; set; }

        public Boolean FieldFontBold { get; set; }

        public bool IsVisible { get; set; }

        public bool IsPrintable { get; set; }

        public bool IsFilePath { get; set; }

        public bool IsFeatClass { get; set; }

        public bool IsRequired { get; set; }

        public string ReservedCWFieldName { get; set; }

        public string EntityUidField { get; set; }

        public string CondScoreField { get; set; }

        public string CondScoreDateField { get; set; }

        /// <summary>
        /// Tag is an untyped object slot for arbitrary data.
        /// </summary>
        public object Tag { get; set; }

        public string EntityType { get; set; }
   }
}
