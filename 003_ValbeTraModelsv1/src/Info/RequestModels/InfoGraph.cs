/*
 * Tags InfoBase with the EntityName value info and adds no data members.
 */
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using ValbeTra.Models.Attributes;
using ValbeTra.Models.v1.Info;

namespace ValbeTra.Models.v1.Info.RequestModels
{
    [EntityName("info")]
    public class InfoGraph : InfoBase
    {
        /// <summary>
        /// Only chains to the parameterless base constructor, so new instances start with all
        /// defaults.
        /// </summary>
        public InfoGraph()
            : base()
        {
        }
    }
}
