/*
 * One HTTP call that returns the response body as a string.
 */
namespace Melroro.Tools.RestAPI.Interfaces
{
    public interface IRequest
    {
        string Invoke(string baseUrl);
    }
}
