/*
 * Employee record as returned by the employee call, which includes inactive employees, so IsActive
 * can be false. It holds identity, login and contact fields along with pay settings.
 */
namespace NorbeMex.Models
{
    public class EmployeeBase
    {
        public int EmployeeSid { get; set; }
        public int DomainId { get; set; }
        public string EmployeeId { get; set; }
        public string FirstName { get; set; }
        public string MiddleInitial { get; set; }
        public string LastName { get; set; }
        public string LoginName { get; set; }
        public string Title { get; set; }
        public string Pager { get; set; }
        public string WorkPhone { get; set; }
        public string Email { get; set; }
        public string EmailReq { get; set; }
        public string Organization { get; set; }
        public bool IsActive { get; set; }
        /// <summary>
        /// Each pay setting is a double rate paired with an int type of the same stem, for example
        /// OvertimeRate with OvertimeType; HourlyRate is the only rate without a type field.
        /// </summary>
        public double HourlyRate { get; set; }
        public double OvertimeRate { get; set; }
        public int OvertimeType { get; set; }
        public double OverheadRate { get; set; }
        public int OverheadType { get; set; }
        public double HolidayRate { get; set; }
        public int HolidayType { get; set; }
        public int BenefitType { get; set; }
        public double BenefitRate { get; set; }
        public int StandbyType { get; set; }
        public double StandbyRate { get; set; }
        public int ShiftDiffType { get; set; }
        public double ShiftDiffRate { get; set; }
        public int OtherRateType { get; set; }
        public double OtherRate { get; set; }
        public string DefaultImgPath { get; set; }
        public string Password { get; set; }
        public string AdDomain { get; set; }
        public int MapServiceId { get; set; }
        public int MobileMapCacheId { get; set; }
        public string UniqueName { get; set; }
        public string FullName { get; set; }
    }
}
