<%@ Page Language="C#" %>
<%@ Register TagPrefix="Renlavex" TagName="jQuery" Src="~/_controltemplates/Renlavex/JSONAPI/Extras/jQuery.ascx" %>
<%@ Register TagPrefix="Renlavex" TagName="Extras" Src="~/_controltemplates/Renlavex/JSONAPI/Extras/Extras.ascx" %>
<%@ Register TagPrefix="Host" Namespace="SharePointHost" Assembly="SharePointHost" %>
<!DOCTYPE html>
<html>
<head>
    <title>Blog</title>
    <Renlavex:jQuery runat="server" />
    <Renlavex:Extras runat="server" />
</head>
<body>
    <form runat="server">
        <Host:BlogReader runat="server" BlogLocation="sites/blog" BlogCategory="News; Events" Posts="5"
            SortOrder="DESC" TitlesOnly="FALSE" WordCount="20" ShowReadMore="TRUE" />
    </form>
</body>
</html>
