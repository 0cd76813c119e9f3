/*
 * Internal generic contract that pairs a typed Value with a StatusCode and a Message string.
 */
using NorbeMex.Enums;

namespace NorbeMex.Models.Response
{
    internal interface IResponse<T>
    {
        T Value { get; set; }
        StatusCode Status { get; set; }
        string Message { get; set; }
    }
}
