/*
 * Holds the web part's settings as plain strings so they serialize to the JSON object that client
 * script reads as settings.
 */
namespace Renlavex.JSONAPI.Extras.Examples.Webparts.SharePointJsonBlogReader
{
    class BlogReaderSettings
    {
        #region Fields
        public string BlogLocation;
        public string BlogCategory;
        public string Posts;
        public string TitlesOnly;
        public string SortOrder;
        public string WordCount;
        public string ShowReadMore;

        #endregion Fields
    }
}
