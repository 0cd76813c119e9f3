/*
 * Plain data holder for one salesman relative record: an integer Id, nullable links to Salesman
 * and Creator, contact text fields and nullable Created and Modified times, with no logic or
 * validation.
 */
using System;
using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.SalesmanRelative
{
    public class SalesmanRelativeBase
    {
        public int Id { get; set; }
        public int? Salesman { get; set; }
        public int? Creator { get; set; }
        public string Name { get; set; }
        public string Address { get; set; }
        public string Phone { get; set; }
        public string Email { get; set; }
        public string Relation { get; set; }
        public string Comment { get; set; }
        public DateTime? Created { get; set; }
        public DateTime? Modified { get; set; }
    }
}
