/*
 * Models one setting as a Property and Value string pair with no logic; FieldType is an int?, and
 * nothing here checks Value against it.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;

namespace ValbeTra.Models.v1.MetaSetting
{
    public class MetaSettingBase
    {
        public int Id { get; set; }
        public string Property { get; set; }
        public string Value { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
        public int? FieldType { get; set; }
        public string Description { get; set; }
    }
}
