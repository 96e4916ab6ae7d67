/*
 * Carries one command's values as plain settable properties with no logic or validation, so every
 * property stays null until something assigns it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading.Tasks;

namespace Renlavex.JSONAPI.Models
{
    public class Command
    {
        public string Id { get; set; }
        public string Type { get; set; }
        public string List { get; set; }
        public string Suffix { get; set; }
        /// <summary>
        /// Typed object, so any value can be assigned; readers must check its runtime type.
        /// </summary>
        public object Fields { get; set; }
        public string Where { get; set; }
        public string Order { get; set; }
        /// <summary>
        /// Stored as text, not a number, so nothing here checks that it parses or is in range.
        /// </summary>
        public string Limit { get; set; }
        public string Sql { get; set; }
        public string SitePath { get; set; }
        public string Connection { get; set; }
    }
}
