using ValbeTra.Models.Attributes;

namespace ValbeTra.Models.v1.GPSFund.RequestModels
{
    /// <summary>
    /// Ties the fund shape to the entity name "gps_fund".
    /// </summary>
    [EntityName("gps_fund")]
    public class GPSFundGraph : GPSFundBase
    {
    }
}
