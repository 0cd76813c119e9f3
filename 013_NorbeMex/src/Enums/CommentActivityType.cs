/*
 * Five comment activity kinds at 1 to 5; the work order export sends WorkOrder.
 */
namespace NorbeMex.Enums
{
    public enum CommentActivityType
    {
        Request = 1,
        WorkOrder = 2,
        CaTask = 3,
        CaObject = 4,
        CaCorrection = 5,
    }
}
