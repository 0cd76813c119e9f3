/*
 * Turns a Charge into a PreinvoiceLineManual. It looks the article up by material number and
 * creates it through ArticleFactory when absent. The unit comes from the shared unit list by the
 * article's unit number, then from the database by the charge's unit name. Only as a last resort
 * is a unit created and added to the list.
 */
using System.Collections.Generic;
using System.Linq;
using Melroro.Also.ImportInvoices.Models.Also;
using Melroro.Also.ImportInvoices.Models.Melroro;
using Melroro.Also.ImportInvoices.Repositories;

namespace Melroro.Also.ImportInvoices.Factories {
    public class PreinvoiceLineManualFactory {
        private readonly ArticleRepository _articleRepository;
        private readonly ArticleFactory _articleFactory;
        private readonly UnitRepository _unitRepository;
        private readonly List<Unit> _units;

        public PreinvoiceLineManualFactory(ArticleRepository articleRepository, ArticleFactory articleFactory,
            UnitRepository unitRepository, List<Unit> units) {
            _articleRepository = articleRepository;
            _articleFactory = articleFactory;
            _unitRepository = unitRepository;
            _units = units;
        }

        public PreinvoiceLineManual Create(Charge charge) {
            // ArticleFactory.Create saves the article, so a later charge with the same material
            // number finds it here instead of creating another.
            var article = _articleRepository.GetByArticleNo(charge.MaterialNumber) ?? _articleFactory.Create(charge);
            // The list lookup matches by number, the repository lookup by name; a unit found by
            // name is not added to the list.
            var unit = _units.FirstOrDefault(x => x.No == article.int_unit) ?? _unitRepository.GetByName(charge.Unit);
            if (unit == null) {
                unit = _unitRepository.Add(charge.Unit);
                _units.Add(unit);
            }
            
            return new PreinvoiceLineManual {
                Price = article.dec_price ?? charge.SalesPriceOfUnit,
                Pricebuy = article.dec_pricebuy ?? charge.CostsOfUnit,
                End = charge.ActualChargeEnd,
                Start = charge.ActualChargeStart,
                Created = charge.BillingStartDate,
                Name = charge.ServiceName,
                ArticleNo = charge.MaterialNumber,
                WorkorderId = System.Convert.ToInt32(charge.ContractId),
                Quantity = charge.UDRCValue,
                Unit = unit,
                NoCost = true
            };
        }
    }
}
