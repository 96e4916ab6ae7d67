/*
 * Builds a form-urlencoded request body from name/value pairs and posts it with WebClient,
 * returning the response body decoded as UTF-8.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;
using System.Net;

namespace Renlavex.SharePointIntegration.Plugins
{
    internal class HTTPPostRequest
    {
        public Dictionary<string, string> Content { get; set; }

        public HTTPPostRequest()
        {
            Content = new Dictionary<string, string>();
        }

        public byte[] CreatePostData()
        {
            StringBuilder url_data = new StringBuilder();

            int addndx = 0;
            // The counter puts an ampersand between pairs but not after the last one, e.g. {a: "x
            // y", b: "1"} gives a=x+y&b=1. Only values are URL-encoded; keys go in as they are. An
            // empty dictionary gives an empty body.
            foreach (KeyValuePair<string, string> pair in Content)
            {
                addndx++;
                url_data.Append(pair.Key);
                url_data.Append("=");
                url_data.Append(HttpUtility.UrlEncode(pair.Value));
                if (addndx < Content.Count)
                    url_data.Append("&");
            }

            return Encoding.UTF8.GetBytes(url_data.ToString());
        }

        public static string PostData(HTTPPostRequest request, string url)
        {
            using (WebClient httpclient = new WebClient())
            {
                httpclient.Headers.Add(HttpRequestHeader.ContentType, "application/x-www-form-urlencoded");
                return Encoding.UTF8.GetString(httpclient.UploadData(url, "POST", request.CreatePostData()));
            }
        }
    }
}
