/*
 * Renders a configurable list of blog posts by sending the web part's editor settings to the
 * browser and letting client script fetch and draw the posts. OnInit calls InitializeControl,
 * which adds the client markup as a literal child and subscribes Page_Load to Load. Page_Load
 * copies each property into a BlogReaderSettings as text, serializes it to JSON and registers it
 * as a script block defining a page-global settings object. On document ready the markup's script
 * reads that object, queries the Posts list through $.renlavex.apiRequest and renders the rows
 * into the blogWebPart div with JsRender.
 */
using System;
using System.ComponentModel;
using System.Globalization;
using System.Web.Script.Serialization;
using System.Web.UI;
using System.Web.UI.WebControls.WebParts;

namespace Renlavex.JSONAPI.Extras.Examples.Webparts.SharePointJsonBlogReader
{
    [ToolboxItemAttribute(false)]
    public class SharePointJsonBlogReader : WebPart
    {
        #region Fields
        private string blogLocation;
        private string blogCategory;
        private int posts;
        protected TitlesByEnum titlesOnly;
        protected SortByEnum sortOrder;
        private int wordCount;
        protected ShowByEnum showReadMore;

        /// <summary>
        /// Unset enum fields hold the first member, so the defaults are ShowReadMore TRUE,
        /// SortOrder DESC and TitlesOnly FALSE. The client receives the member names, not the
        /// numbers.
        /// </summary>
        public enum ShowByEnum { TRUE, FALSE }
        public enum SortByEnum { DESC, ASC }
        public enum TitlesByEnum { FALSE, TRUE }

        #endregion Fields

        #region Properties

        /// <summary>
        /// Shared personalization keeps one value for all users. The templates build links as "/" +
        /// value + "/Lists/Posts/Post.aspx?ID=", so "sites/blog" with ID 3 yields
        /// /sites/blog/Lists/Posts/Post.aspx?ID=3.
        /// </summary>
        [WebBrowsable(true),
        WebDescription("The url to the blog, ie. sites/blog"),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("Blog web")]
        public string BlogLocation
        {
            get { return blogLocation; }
            set { blogLocation = value; }
        }

        /// <summary>
        /// A null or empty value leaves the query's Where clause empty. Otherwise the client splits
        /// the value on semicolons and trims each name before building the OR filter.
        /// </summary>
        [WebBrowsable(true),
        WebDescription("Type category/categories to fetch, separate with semicolon."),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("Category/Categories")]
        public string BlogCategory
        {
            get { return blogCategory; }
            set { blogCategory = value; }
        }

        [WebBrowsable(true),
        WebDescription("How many posts to fetch"),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("No. posts")]
        public int Posts
        {
            // A stored 0, the default for a new web part, reads as 5, so the client's Limit
            // becomes "5".
            get { return posts == 0 ? 5 : posts; }
            set { posts = value; }
        }

        /// <summary>
        /// TRUE requests only Title and ID and uses the title-only template. FALSE also fetches
        /// Body and uses the full template.
        /// </summary>
        [WebBrowsable(true),
        WebDescription("If TRUE the control only renders the title link."),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("Show titles only")]
        public TitlesByEnum TitlesOnly
        {
            get { return titlesOnly; }
            set { titlesOnly = value; }
        }

        /// <summary>
        /// The value is appended to "PublishedDate " as the query's Order, giving for example
        /// "PublishedDate DESC" for newest first.
        /// </summary>
        [WebBrowsable(true),
        WebDescription("ASC = Oldest post first, DESC = Newest post first"),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("Sort order")]
        public SortByEnum SortOrder
        {
            get { return sortOrder; }
            set { sortOrder = value; }
        }

        /// <summary>
        /// The value is sent as invariant text, and the full template compares it with the string
        /// "0". Any other value cuts the body to that many words through the truncate helper.
        /// </summary>
        [WebBrowsable(true),
        WebDescription("How many words to display, 0 will render the entire post."),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("No. words")]
        public int WordCount
        {
            get { return wordCount; }
            set { wordCount = value; }
        }

        /// <summary>
        /// In the full template, TRUE shows the title as plain text with a separate Read more link.
        /// FALSE makes the title itself the link.
        /// </summary>
        [WebBrowsable(true),
        WebDescription("If TRUE the control renders a read more link."),
        Category("SharePoint Blog Settings"),
        Personalizable(PersonalizationScope.Shared),
        WebDisplayName("Show read more link")]
        public ShowByEnum ShowReadMore
        {
            get { return showReadMore; }
            set { showReadMore = value; }
        }

        #endregion Properties

        #region Methods

        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
            InitializeControl();
        }

        protected void Page_Load(object sender, EventArgs e)
        {
            // Everything becomes text, for example Posts "5" and SortOrder "DESC", because the
            // client script and templates compare against strings. Invariant culture keeps the
            // digits independent of the server's regional settings.
            var settings = new BlogReaderSettings
            {
                BlogLocation = BlogLocation,
                BlogCategory = BlogCategory,
                Posts = Posts.ToString(CultureInfo.InvariantCulture),
                ShowReadMore = ShowReadMore.ToString(),
                SortOrder = SortOrder.ToString(),
                TitlesOnly = TitlesOnly.ToString(),
                WordCount = WordCount.ToString(CultureInfo.InvariantCulture)
            };

            var serializer = new JavaScriptSerializer();
            var settingsJSON = serializer.Serialize(settings);

            // Embeds the JSON as an object literal assigned to a global named settings, which is
            // the name the markup's script reads.
            var settingsScript = string.Format(
                "<script type=\"text/javascript\">var settings={0}</script>", 
                settingsJSON);

            // This is needed due to the UpdatePanel partial rendering thingy SharePoint is doing.
            if (!Page.ClientScript.IsClientScriptBlockRegistered("blogClientScript"))
            {
                // The block is registered under this control's type and the key
                // "blogClientScript", so it is emitted at most once per page render.
                Page.ClientScript.RegisterClientScriptBlock(GetType(), "blogClientScript", settingsScript);
            }
        }

        #region Auto-generated

        /// <summary>
        /// Control Rendering Compatibility
        /// </summary>
        public static implicit operator TemplateControl(SharePointJsonBlogReader target)
        {
            // Returns the wrapped TemplateControl and maps a null web part to null instead of
            // throwing.
            return target == null ? null : target.TemplateControl;
        }

        /// <summary>
        /// Adds the whole client side as a single LiteralControl child: the script, the two
        /// JsRender templates and the empty blogWebPart div that receives the output.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        private void __BuildControlTree(SharePointJsonBlogReader __ctrl)
        {
            // An empty result only logs "no data" and leaves the div empty, and the error callback
            // does nothing. Passing settings as JsRender helpers is what lets ~BlogLocation,
            // ~ShowReadMore and ~WordCount resolve inside the templates.
            System.Web.UI.IParserAccessor __parser = ((System.Web.UI.IParserAccessor)(__ctrl));
            // The markup relies on jQuery, JsRender and $.renlavex.apiRequest being loaded first.
            // The category filter ORs together one equality test per semicolon-separated name. For
            // example, "News; Events" becomes CategoryWithLink = 'News' OR CategoryWithLink =
            // 'Events'.
            __parser.AddParsedSubObject(new System.Web.UI.LiteralControl(@"

<script type=""text/javascript"">
    /*
    Settings
        - BlogLocation
        - BlogCategory
        - Posts
        - ShowReadMore
        - SortOrder
        - TitlesOnly
        - WordCount
    */

    var posts;
    var rows;

    $(document).ready(function () {

        // Build some queries
        var condition = '';
        if (settings.BlogCategory) {
            var blogCategories = settings.BlogCategory.split("";"").clean('');

            for (i = 0; i < blogCategories.length; i++) {
                // Build a JSONPath Query
                condition += ""CategoryWithLink = '"" + blogCategories[i].trim() + ""'"";

                // If not last post add an or
                if (i < blogCategories.length - 1) {
                    condition += "" OR "";
                }
            }
        }

        // Get the data
        var postsCommand = {
            Type: ""SELECT"",
            List: ""Posts"",
            Fields: (settings.TitlesOnly == ""TRUE"") ? ""Title, ID"" : ""Title, Body, ID"",
            Where: condition,
            Order: ""PublishedDate "" + settings.SortOrder,
            Limit: settings.Posts,
            SitePath: settings.BlogLocation
        };

        $.renlavex.apiRequest({
            error: function () { },
            data: postsCommand,
            success: function (d) {
                posts = $.parseJSON(d);
                render(posts);
            }
        });

        function render(posts) {
            // get the rows
            rows = posts.List.Content.Row;

            if (rows.length == 0) {
                console.log(""no data"");
                return;
            }


            if (settings.TitlesOnly == ""TRUE"") {
                $(""#blogWebPart"").html(
                    $(""#titleOnlyTemplate"").render(rows, settings)
                );
            } else {
                $(""#blogWebPart"").html(
                    $(""#fullTemplate"").render(rows, settings)
                );
            }

        }

        //text.TruncateAtWord(10)
    });

    $.views.helpers({
        format: function (val, format) {
            switch (format) {
                case ""upper"":
                    return val.toUpperCase();
                case ""lower"":
                    return val.toLowerCase();
            }
        },
        truncate: function (val, words) {
            return val.TruncateAtWord(words);
        }
    });

</script>

<script id=""titleOnlyTemplate"" type=""text/x-jsrender"">
    <h2><a href=""/{{>~BlogLocation}}/Lists/Posts/Post.aspx?ID={{>ID}}"">{{>Title}}</a></h2>
</script>

<script id=""fullTemplate"" type=""text/x-jsrender"">
    {{if ~ShowReadMore == ""TRUE""}}
        <h2>{{>Title}}</h2>
    {{else}}
        <h2><a href=""/{{>~BlogLocation}}/Lists/Posts/Post.aspx?ID={{>ID}}"">{{>Title}}</a></h2>
    {{/if}}

    {{if ~WordCount == ""0""}}
        <p>{{>Body}}</p>
    {{else}}
        <p>{{>~truncate(Body, ~WordCount)}}</p>
    {{/if}}

    {{if ~ShowReadMore == ""TRUE""}}
        <a href=""/{{>~BlogLocation}}/Lists/Posts/Post.aspx?ID={{>ID}}"" style=""text-align: right;"">Read more</a>
    {{/if}}
</script>



<div id=""blogWebPart""></div>

"));
        }

        /// <summary>
        /// Must run once per instance, because each call adds another copy of the markup and
        /// another Page_Load subscription.
        /// </summary>
        private void InitializeControl()
        {
            __BuildControlTree(this);
            this.Load += new System.EventHandler(this.Page_Load);
        }

        /// <summary>
        /// Evaluates a data-binding expression against the page's current data item. Outside data
        /// binding, Page.GetDataItem throws.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        protected virtual object Eval(string expression)
        {
            return DataBinder.Eval(Page.GetDataItem(), expression);
        }

        [EditorBrowsable(EditorBrowsableState.Never)]
        protected virtual string Eval(string expression, string format)
        {
            return DataBinder.Eval(Page.GetDataItem(), expression, format);
        }

        #endregion Auto-generated

        #endregion Methods
    }
}
