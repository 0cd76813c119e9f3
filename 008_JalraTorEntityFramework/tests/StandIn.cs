using System;

namespace JalraTor.EntityFramework.Tests
{
    /// <summary>
    /// Where the stand-in tests of the parts on this model find the SQL Server stand-in
    /// (stubs/SqlServer/standin.sh starts it; STANDIN_DSN overrides where it listens). The other
    /// parts' test projects link this file.
    /// </summary>
    public static class StandIn
    {
        public static string Dsn => Environment.GetEnvironmentVariable("STANDIN_DSN")
            ?? "Data Source=127.0.0.1,14330;Initial Catalog=melroro;User ID=sa;Password=standin";
    }
}
