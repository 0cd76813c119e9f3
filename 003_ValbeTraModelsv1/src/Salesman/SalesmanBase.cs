namespace ValbeTra.Models.v1.Salesman
{
    /// <summary>
    /// Salesman record; holds the key that work orders' SalesmanId and ManagerId point at.
    /// </summary>
    public class SalesmanBase
    {
        public int Id { get; set; }
    }
}
