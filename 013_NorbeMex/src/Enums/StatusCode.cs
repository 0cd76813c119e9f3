/*
 * ConnectionError is pinned at -1, so Ok is 0 and the default, followed by Error 1, Unauthorized 2
 * and InvalidCredentials 3.
 */
namespace NorbeMex.Enums
{
    public enum StatusCode
    {
        ConnectionError=-1,
        Ok,
        Error,
        Unauthorized,
        InvalidCredentials
    }
}
