/*
 * Base for API clients. It runs a request against a stored base URL and turns the text or bytes
 * that come back into T with Json.NET. Every method is virtual, so a subclass can change how
 * responses are handled.
 */
using Newtonsoft.Json;
using Melroro.Tools.RestAPI.Interfaces;

namespace Melroro.Tools.RestAPI.RestAPICallers
{
    public abstract class RestApiCaller : IRestApiCaller
    {
        protected readonly string _baseUrl;

        protected RestApiCaller(string baseUrl)
        {
            _baseUrl = baseUrl;
        }


        public virtual T Authenticate<T>(IRequest request)
        {
            return JsonConvert.DeserializeObject<T>(request.Invoke(_baseUrl));
        }

        public virtual T GetData<T>(IRequest request)
        {
            string response = request.Invoke(_baseUrl);
            // When T is string, the raw body is returned as it is, since parsing non-JSON text as
            // JSON would fail.
            if (typeof(T) == response.GetType())
            {
                return ((T)System.Convert.ChangeType(response, typeof(T)));
            }

            return JsonConvert.DeserializeObject<T>(response);
        }

        public virtual T PostData<T>(IRequest request)
        {
            return JsonConvert.DeserializeObject<T>(request.Invoke(_baseUrl));
        }

        public virtual T UploadFiles<T>(IUploadFileRequest request)
        {
            var bytes = request.Invoke();
            // The upload response bytes are decoded as UTF-8 before JSON parsing, whatever charset
            // the server declared.
            return JsonConvert.DeserializeObject<T>(System.Text.Encoding.UTF8.GetString(bytes));
        }
    }
}
