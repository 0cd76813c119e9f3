/*
 * Generic response contract pairing a typed data payload with error and metadata.
 */
namespace CalraTo.Models.Response
{
    public interface IResponse<T>
    {
        T data { get; set; }
        Error error { get; set; }
        Metadata metadata { get; set; }
    }
}
