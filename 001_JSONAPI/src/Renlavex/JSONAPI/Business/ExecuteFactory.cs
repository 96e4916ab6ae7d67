using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Renlavex.JSONAPI.Models;
using Renlavex.SharePointConnector;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using System;

namespace Renlavex.JSONAPI.Business
{
    public class ExecuteFactory
    {
        /// <summary>
        /// Each reads the first property of a JSON object token; an object with no properties makes
        /// First() throw.
        /// </summary>
        private static Func<JToken, string> KeyExtractor = field => ((IEnumerable)field).Cast<KeyValuePair<string, JToken>>().First().Key;
        private static Func<JToken, string> ValueExtractor = field => ((IEnumerable)field).Cast<KeyValuePair<string, JToken>>().First().Value.ToString();
        private static Func<JToken, string> NestedKeyExtractor = field => ((IEnumerable)field).Cast<KeyValuePair<string, JToken>>().First().Key;
        private static Func<JToken, string> NestedValueExtractor = field => ((IEnumerable)field).Cast<KeyValuePair<string, JToken>>().First().Value.ToString();
    }
}
