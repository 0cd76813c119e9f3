/*
 * A code and description paired with a numeric score.
 */
namespace NorbeMex.Models
{
    public class CodeDescScore
    {
            public string Code { get; set; }
            public string Description { get; set; }
            public double Score { get; set; }

    }
}
