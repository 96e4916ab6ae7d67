<%@ Control Language="C#" Inherits="Renlavex.JSONAPI.Extras.CONTROLTEMPLATES.Renlavex.JSONAPI.Extras.Extras" %>
<script type="text/javascript">
    // Runs one command (or a batch) on the JSON service; success gets the JSON text it returned.
    $.renlavex = {
        apiRequest: function (options) {
            $.ajax({
                url: "/_vti_bin/Renlavex/JSONAPI/JsonService.svc/Items",
                type: "GET",
                dataType: "json",
                data: { command: JSON.stringify(options.data) },
                success: options.success,
                error: options.error
            });
        }
    };

    // Removes every element equal to value.
    Array.prototype.clean = function (value) {
        for (var i = 0; i < this.length; i++) {
            if (this[i] == value) {
                this.splice(i--, 1);
            }
        }
        return this;
    };

    // The first words of the text.
    String.prototype.TruncateAtWord = function (words) {
        return this.split(" ").slice(0, words).join(" ");
    };
</script>
