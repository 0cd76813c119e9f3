/*
 * One record as 34 public auto-properties: nullable int columns, many free-text strings and three
 * nullable timestamps. Only id is non-nullable, so a new instance starts with id 0 and everything
 * else null. articleorderview declares the same members separately, so edits here do not reach it.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
namespace JalraTor.EntityFramework
{
    public class articleorder
    {
        public int id { get; set; }
        public Nullable<int> int_office { get; set; }
        public Nullable<int> int_ordertype { get; set; }
        public Nullable<int> int_salesman { get; set; }
        public Nullable<int> int_customer { get; set; }
        public string str_reference { get; set; }
        public string str_comment { get; set; }
        /// <summary>
        /// int_project0 to int_project2 are three separate nullable ints, not an array, so code
        /// handling them must address each one by name.
        /// </summary>
        public Nullable<int> int_project0 { get; set; }
        public Nullable<int> int_project1 { get; set; }
        public Nullable<int> int_project2 { get; set; }
        public string str_receiver { get; set; }
        public string str_receiverphone { get; set; }
        public string str_invoicemarking { get; set; }
        public string str_workingsite { get; set; }
        public string str_invoiceno { get; set; }
        public string str_errordescription { get; set; }
        public string str_measuredescription { get; set; }
        public string str_other { get; set; }
        public string str_assigner { get; set; }
        public string str_jobtype { get; set; }
        public string str_corporateno { get; set; }
        /// <summary>
        /// str_company is a string and int_company, further down, is an int?. They are distinct
        /// members, and neither is derived from the other.
        /// </summary>
        public string str_company { get; set; }
        public string str_address1 { get; set; }
        public string str_address2 { get; set; }
        public string str_postcode { get; set; }
        public string str_city { get; set; }
        public Nullable<int> int_status { get; set; }
        public Nullable<System.DateTime> time_created { get; set; }
        public Nullable<System.DateTime> time_modified { get; set; }
        public Nullable<System.DateTime> time_date { get; set; }
        public Nullable<int> int_company { get; set; }
        public Nullable<int> int_customer_no { get; set; }
        public Nullable<int> int_salesman_rent { get; set; }
        public Nullable<int> int_workorder { get; set; }
    }
}
