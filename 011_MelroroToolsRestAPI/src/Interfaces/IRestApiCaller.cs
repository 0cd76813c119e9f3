/*
 * Invokes requests against a base address and converts each response into the requested type.
 */
namespace Melroro.Tools.RestAPI.Interfaces
{
    public interface IRestApiCaller
    {
        Result Authenticate<Result>(IRequest request);

        Result GetData<Result>(IRequest request);

        Result PostData<Result>(IRequest request);

        Result UploadFiles<Result>(IUploadFileRequest request);
    }
}
