/*
 * Converts an in-memory manual preinvoice line into a new database row. It copies the times, name,
 * article number, workorder, quantity, unit and buy price, and sets the sale price, discount and
 * flags to zero.
 */
using System;
using JalraTor.EntityFramework;
using MelroroLibrary.Enums;

namespace Melroro.Also.ImportInvoices
{
    public class Mapper
    {
        public preinvoice_line_manual Map(Models.Melroro.PreinvoiceLineManual preinvoiceLineManual, salesman salesman)
        {   
            // Unit must be set, because its name and number are read directly. NoCost true becomes
            // 1 and false becomes 0. A null salesman leaves int_salesman null. time_date holds
            // only the start date as "yyyy-MM-dd" text. Product type is always TimeMinutes.
            var row = new preinvoice_line_manual
            {
                dec_price = 0,
                dec_pricebuy = preinvoiceLineManual.Pricebuy,
                time_end = preinvoiceLineManual.End,
                time_start = preinvoiceLineManual.Start,
                time_created = preinvoiceLineManual.Created,
                time_modified = DateTime.Now,
                str_name = preinvoiceLineManual.Name,
                str_article_no = preinvoiceLineManual.ArticleNo,
                int_workorder = preinvoiceLineManual.WorkorderId,
                dec_quantity = preinvoiceLineManual.Quantity,
                str_unit = preinvoiceLineManual.Unit.Name,
                int_unit = preinvoiceLineManual.Unit.No,
                int_nocost = Convert.ToInt32(preinvoiceLineManual.NoCost),
                int_producttype = (int)ArticleType.TimeMinutes,
                int_summaryextra = 0,
                dec_discount = 0,
                int_flags = 0,
                int_exclude = 0,
                int_salesman = salesman?.id,
                time_date = preinvoiceLineManual.Start.ToString("yyyy-MM-dd")
            };

            return row;
        }
    }
}
