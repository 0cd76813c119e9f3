/*
 * An upload call that returns the raw response body as bytes.
 */
namespace Melroro.Tools.RestAPI.Interfaces
{
    public interface IUploadFileRequest
    {
        byte[] Invoke();
    }
}
