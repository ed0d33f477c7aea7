/*
 * Small HTTP helpers: GetHTTPClient builds an HttpClient with a base address and an API_KEY
 * header, and the Execute methods send GET, POST or DELETE and pass the response to
 * HandleResponse. HandleResponse calls onSuccess with the raw body and a parsed value, or onError
 * with a message. Network failures are not caught here and reach the caller as exceptions.
 */
using System;
using System.Net.Http;
using System.Text.Json;
using System.Threading.Tasks;

namespace Obmeno
{
    internal class RESTHelpers
    {
        internal static HttpClient GetHTTPClient(string uri, string apiKey = null)
        {
            HttpClient httpClient = new HttpClient { BaseAddress = new Uri(uri) };
            httpClient.DefaultRequestHeaders.Add("API_KEY", CommonLicensing.Lib.Settings.API_KEY);
            return httpClient;
        }

        internal static async Task ExecuteGet<T>(HttpClient client, string relativeURI, Action<string, T> onSuccess,Action<string> onError)
        {
            HttpResponseMessage response = await client.GetAsync(relativeURI);
            await HandleResponse<T>(response, onSuccess, onError);
        }

        internal static async Task ExecutePost<T>(HttpClient client, string relativeURI, Action<string, T> onSuccess, Action<string> onError, HttpContent content = null)
        {
            HttpResponseMessage response = await client.PostAsync(relativeURI, content);
            await HandleResponse(response, onSuccess, onError);
        }

        internal static async Task ExecuteDelete<T>(HttpClient client, string relativeURI, Action<string, T> onSuccess, Action<string> onError)
        {
            HttpResponseMessage response = await client.DeleteAsync(relativeURI);
            await HandleResponse(response, onSuccess, onError);
        }

        private static async Task HandleResponse<T>(HttpResponseMessage response, Action<string, T> onSuccess,
            Action<string> onError)
        {
            string content = await response.Content.ReadAsStringAsync();

            if (response.IsSuccessStatusCode)
            {
                // The media type must match exactly, so application/problem+json or a missing
                // Content-Type takes the else branch, where onSuccess gets default(T).
                if ("application/json" == response.Content.Headers.ContentType?.MediaType)
                {
                    T result =
                        JsonSerializer.Deserialize<T>(content, new JsonSerializerOptions {PropertyNameCaseInsensitive = true});
                    onSuccess?.Invoke(content, result);
                }
                else
                    onSuccess?.Invoke(content, default);
            }
            else
            {
                if ("application/json" == response.Content.Headers.ContentType?.MediaType)
                {
                    JsonDocument result =
                        JsonSerializer.Deserialize<JsonDocument>(content, new JsonSerializerOptions { PropertyNameCaseInsensitive = true });
                    // GetProperty is case-sensitive and throws KeyNotFoundException when the body
                    // has no Message property.
                    onError?.Invoke(result.RootElement.GetProperty("Message").ToString());
                }
                else
                    onError?.Invoke(content);
            }
        }
    }
}
