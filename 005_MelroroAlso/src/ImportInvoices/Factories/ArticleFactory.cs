/*
 * Creates and saves a new article from a Charge. It first resolves the charge's unit by name
 * against a unit list shared with other code, and adds a new unit through the UnitRepository when
 * none matches. Any new unit is appended to that list so later calls reuse it. The article takes
 * the charge's unit prices, service name and material number, plus the default type and category
 * given to the constructor.
 */
using System.Collections.Generic;
using System.Linq;
using Melroro.Also.ImportInvoices.Models.Also;
using Melroro.Also.ImportInvoices.Models.Melroro;
using Melroro.Also.ImportInvoices.Repositories;
using JalraTor.EntityFramework;

namespace Melroro.Also.ImportInvoices.Factories {
    public class ArticleFactory {
        private readonly ArticleRepository _articleRepository;
        private readonly UnitRepository _unitRepository;
        private readonly List<Unit> _units;
        private readonly int _default_type;
        private readonly int _default_category;

        public ArticleFactory(ArticleRepository articleRepository, UnitRepository unitRepository,
            List<Unit> units, int defaultType, int defaultCategory) {
            _articleRepository = articleRepository;
            _unitRepository = unitRepository;
            _units = units;
            _default_type = defaultType;
            _default_category = defaultCategory;
        }

        public article Create(Charge charge) {
            // Matching is by exact, case-sensitive name; Charge.Unit is parsed from
            // BillableParameter, so it is either "GB" or "st".
            var unit = _units.FirstOrDefault(x => x.Name == charge.Unit);
            if (unit == null) {
                unit = _unitRepository.Add(charge.Unit);
                _units.Add(unit);
            }

            // ArticleRepository.Add saves immediately, so the article is stored before Create
            // returns; int_producttype is fixed at 2 for every article made here.
            return _articleRepository.Add(new article {
                dec_price = charge.SalesPriceOfUnit,
                dec_pricebuy = charge.CostsOfUnit,
                str_name = charge.ServiceName,
                str_no = charge.MaterialNumber,
                int_deleted = 0,
                time_created = System.DateTime.Now,
                time_modified = System.DateTime.Now,
                int_unit = unit.No,
                int_flags = 0,
                int_type = _default_type,
                int_producttype = 2,
                int_category = _default_category
            });
        }
    }
}
