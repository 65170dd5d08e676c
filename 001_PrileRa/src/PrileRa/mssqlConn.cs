namespace PrileRa
{
    /// <summary>
    /// SQL Server connection handed by DynamicClass to the constructor of the type it creates.
    /// </summary>
    public class mssqlConn
    {
    }
}
