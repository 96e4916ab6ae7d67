/*
 * Statement kinds QueryType recognises; each name must match its keyword list.
 */
namespace Renlavex.JSONAPI.Models
{
    public enum CommandType
    {
        SHOW,
        SELECT,
        INSERT,
        UPDATE,
        DELETE,
        CALL,
        USE,
    }
}
