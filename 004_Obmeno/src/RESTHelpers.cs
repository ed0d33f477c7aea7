using System;
using System.Net.Http;
using System.Net.Http.Json;
using System.Text.Json;
using System.Threading.Tasks;
using FungusLic2.Lib;

namespace Obmeno
{
    /// <summary>
    /// Wraps calls to the licensing service and hands back the outcome through callbacks instead of
    /// return values or exceptions for HTTP status.
    /// </summary>
    internal class RESTHelpers
    {
        internal static HttpClient GetHTTPClient(string uri, string apiKey = null)
        {
            var client = new HttpClient { BaseAddress = new Uri(uri) };
            // Every request sent by this client carries this header, set from Settings.API_KEY.
            client.DefaultRequestHeaders.Add("API_KEY", Settings.API_KEY);

            return client;
        }

        /// <summary>
        /// Executes Get against the specified RelativeUri.
        /// If Successful, then it will return "content" as String and "T" data, if JSON return.
        /// </summary>
        /// <typeparam name="T">Type of data to return</typeparam>
        /// <param name="client">The HttpClient to use, that has the BaseURI defined.</param>
        /// <param name="relativeURI">The URI fragment to resolve against the Base URI.</param>
        /// <param name="onSuccess"></param>
        /// <param name="onError"></param>
        /// <returns></returns>
        internal static async Task ExecuteGet<T>(HttpClient client, string relativeURI, Action<string, T> onSuccess, Action<string> onError)
        {
            var response = await client.GetAsync(relativeURI);

            await HandleResponse(response, onSuccess, onError);
        }

        /// <summary>
        /// Executes Post against the specified RelativeUri, without content.
        /// If Successful, then it will return "content" as String and "T" data, if JSON return.
        /// </summary>
        /// <typeparam name="T"></typeparam>
        /// <param name="client">The HttpClient to use, that has the BaseURI defined.</param>
        /// <param name="relativeURI">The URI fragment to resolve against the Base URI.</param>
        /// <param name="onSuccess"></param>
        /// <param name="onError"></param>
        /// <returns></returns>
        internal static async Task ExecutePost<T>(HttpClient client, string relativeURI, Action<string, T> onSuccess, Action<string> onError)
        {
            var response = await client.PostAsync(relativeURI, null);

            await HandleResponse(response, onSuccess, onError);
        }

        /// <summary>
        /// Executes Delete against the specified RelativeUri.
        /// Returns data as T by deserializing json if Successful.
        /// </summary>
        /// <typeparam name="T">Type of data to return</typeparam>
        /// <param name="client">The HttpClient to use, that has the BaseURI defined.</param>
        /// <param name="relativeURI">The URI fragment to resolve against the Base URI.</param>
        /// <param name="onSuccess"></param>
        /// <param name="onError"></param>
        /// <returns></returns>
        internal static async Task ExecuteDelete<T>(HttpClient client, string relativeURI, Action<string, T> onSuccess, Action<string> onError)
        {
            var response = await client.DeleteAsync(relativeURI);

            await HandleResponse(response, onSuccess, onError);
        }

        /// <summary>
        /// Generic response handling for GET, POST and DELETE.
        /// If the Media-Type is Json, then it will attempt to deserialize the Json content to the Generic T.
        /// </summary>
        /// <typeparam name="T">Type of Data to be returned in the event of success</typeparam>
        /// <param name="response">The HttpClient response message.</param>
        /// <param name="onSuccess">Called when RestCall is successful. Used to know data has completed processing.</param>
        /// <param name="onError">Called when RestCall is not successful.</param>
        /// <returns>The generic task that was created.</returns>
        private static async Task HandleResponse<T>(HttpResponseMessage response, Action<string, T> onSuccess, Action<string> onError)
        {
            // The body is read before the status check so the success path and the error path both
            // have the raw text.
            string content = await response.Content.ReadAsStringAsync();

            if (response.IsSuccessStatusCode)
            {
                // The body is deserialized only when the media type is exactly application/json.
                // Any other type passes default(T) to the callback, which is null for reference
                // types.
                if (response.Content.Headers.ContentType?.MediaType == "application/json")
                {
                    // Matching is case-insensitive, so a property named "message" still binds to
                    // Message.
                    T resultValue = JsonSerializer.Deserialize<T>(content, new JsonSerializerOptions { PropertyNameCaseInsensitive = true });

                    // Both callbacks are optional, and a null one is skipped.
                    onSuccess?.Invoke(content, resultValue);
                }
                else
                    onSuccess?.Invoke(content, default);
            }
            else
            {
                // An error body sent as JSON must contain a "Message" property at the root.
                // GetProperty throws KeyNotFoundException when it is missing, and the callback
                // then never runs.
                if (response.Content.Headers.ContentType?.MediaType == "application/json")
                {
                    var result = JsonSerializer.Deserialize<JsonDocument>(content, new JsonSerializerOptions { PropertyNameCaseInsensitive = true });

                    onError?.Invoke(result.RootElement.GetProperty("Message").ToString());
                }
                else
                    onError?.Invoke(content);
            }
        }
    }
}
