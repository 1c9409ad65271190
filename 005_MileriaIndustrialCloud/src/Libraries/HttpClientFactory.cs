/*
 * Holds one HttpClient, created once when the type is first used and shared by every caller.
 */
using System.Net.Http;

namespace Mileria.IndustrialCloud.Libraries
{
    public static class HttpClientFactory
    {

        private static readonly HttpClient HttpClientValue = new HttpClient{};


        public static HttpClient HttpClient => HttpClientValue;
    }
}
