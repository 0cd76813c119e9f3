/*
 * Two labor categories: Employee is 0 and the default, and Contractor is 1.
 */
namespace NorbeMex.Enums
{
    public enum LaborCategory
    {
        Employee,
        Contractor
    }
}
