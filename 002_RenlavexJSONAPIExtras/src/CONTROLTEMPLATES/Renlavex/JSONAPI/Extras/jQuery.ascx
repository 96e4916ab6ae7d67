<%@ Control Language="C#" Inherits="Renlavex.JSONAPI.Extras.CONTROLTEMPLATES.Renlavex.JSONAPI.Extras.jQuery" %>
<script type="text/javascript" src="/_layouts/Renlavex/JSONAPI/Extras/jquery.min.js"></script>
<script type="text/javascript" src="/_layouts/Renlavex/JSONAPI/Extras/jsrender.min.js"></script>
