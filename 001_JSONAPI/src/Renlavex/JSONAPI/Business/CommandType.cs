/*
 * Maps the first space-separated word of a statement, upper-cased, to a Models.CommandType value,
 * or returns null when the text is blank or starts with any other word.
 */
using System.Linq;
using Renlavex.JSONAPI.Models;
using System;
using System.Collections.Generic;

namespace Renlavex.JSONAPI.Business
{
    public static class CommandType
    {
        public static Models.CommandType? QueryType(this string sharePointQuery)
        {
            var words = sharePointQuery.Trim().Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length <= 0)
                return null;

            var command = words[0].ToUpper();
            var typeNames = new List<string>() { "SHOW", "SELECT", "INSERT", "UPDATE", "DELETE", "CALL", "USE" };

            // The word is checked against the list before Enum.Parse, so an unknown word gives
            // null rather than throwing; " select * from Tasks" yields SELECT, but "SELECT\n*"
            // does not match because words split only on spaces.
            if(typeNames.Exists(x => x.Equals(command)))
            {
                var types = Enum.GetValues(typeof(Models.CommandType)).Cast<Models.CommandType>().AsQueryable();
                var commandToCompare = (Models.CommandType)Enum.Parse(typeof(Models.CommandType), typeNames.Single(x => x.Equals(command)));
                return types.Single(x => x.Equals(commandToCompare));
            }

            return null;
        }
    }
}
